Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    Partial Public Class PlayoutStringResources
        
        '''<summary>
        '''  Looks up a localized string similar to Grid below shows possible scheduling pattern typical item in category might be placed based on how many other items are in category.
        '''</summary>
        Public Shared ReadOnly Property GridBelowShowsPossibleSchedulingPatternTypicalItemInCategoryMightBePlacedBasedOnHowManyOtherItemsAreInCategoryText() As String
            Get
                Return ResourceManager.GetString("GridBelowShowsPossibleSchedulingPatternTypicalItemInCategoryMightBePlacedBasedOnHowM"& _ 
                        "anyOtherItemsAreInCategoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Group range:.
        '''</summary>
        Public Shared ReadOnly Property GroupRangeColonText() As String
            Get
                Return ResourceManager.GetString("GroupRangeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Group reference was not supplied..
        '''</summary>
        Public Shared ReadOnly Property GroupReferenceWasNotSuppliedText() As String
            Get
                Return ResourceManager.GetString("GroupReferenceWasNotSuppliedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to If guid field included, then it must be set to a valid guid..
        '''</summary>
        Public Shared ReadOnly Property GuidFieldIncludedThenMustBeSetToValidGuidText() As String
            Get
                Return ResourceManager.GetString("GuidFieldIncludedThenMustBeSetToValidGuidText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware controlled.
        '''</summary>
        Public Shared ReadOnly Property HardwareControlledText() As String
            Get
                Return ResourceManager.GetString("HardwareControlledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware device: ( {0} ).
        '''</summary>
        Public Shared ReadOnly Property HardwareDeviceColonText() As String
            Get
                Return ResourceManager.GetString("HardwareDeviceColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware Devices on Localhost.
        '''</summary>
        Public Shared ReadOnly Property HardwareDeviceOnLocalhostText() As String
            Get
                Return ResourceManager.GetString("HardwareDeviceOnLocalhostText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware devices.
        '''</summary>
        Public Shared ReadOnly Property HardwareDevicesText() As String
            Get
                Return ResourceManager.GetString("HardwareDevicesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware Device.
        '''</summary>
        Public Shared ReadOnly Property HardwareDeviceText() As String
            Get
                Return ResourceManager.GetString("HardwareDeviceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware line Assignment.
        '''</summary>
        Public Shared ReadOnly Property HardwareLineAssignmentText() As String
            Get
                Return ResourceManager.GetString("HardwareLineAssignmentText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware Lines.
        '''</summary>
        Public Shared ReadOnly Property HardwareLinesText() As String
            Get
                Return ResourceManager.GetString("HardwareLinesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware Line.
        '''</summary>
        Public Shared ReadOnly Property HardwareLineText() As String
            Get
                Return ResourceManager.GetString("HardwareLineText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware manager status: {0}.
        '''</summary>
        Public Shared ReadOnly Property HardwareManagerStatusText() As String
            Get
                Return ResourceManager.GetString("HardwareManagerStatusText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware server device connection.
        '''</summary>
        Public Shared ReadOnly Property HardwareServerDeviceConnectionText() As String
            Get
                Return ResourceManager.GetString("HardwareServerDeviceConnectionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware server device.
        '''</summary>
        Public Shared ReadOnly Property HardwareServerDeviceText() As String
            Get
                Return ResourceManager.GetString("HardwareServerDeviceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hardware service issue.
        '''</summary>
        Public Shared ReadOnly Property HardwareServiceIssueText() As String
            Get
                Return ResourceManager.GetString("HardwareServiceIssueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _Hardware...
        '''</summary>
        Public Shared ReadOnly Property HardwareSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("HardwareSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to has an item bound to.
        '''</summary>
        Public Shared ReadOnly Property HasAnItemBoundToText() As String
            Get
                Return ResourceManager.GetString("HasAnItemBoundToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Has any item follow attributes:.
        '''</summary>
        Public Shared ReadOnly Property HasAnyItemFollowAttributesColonText() As String
            Get
                Return ResourceManager.GetString("HasAnyItemFollowAttributesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to has hook.
        '''</summary>
        Public Shared ReadOnly Property HasHookText() As String
            Get
                Return ResourceManager.GetString("HasHookText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to has follow attributes.
        '''</summary>
        Public Shared ReadOnly Property HasItemFollowAttributesText() As String
            Get
                Return ResourceManager.GetString("HasItemFollowAttributesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to has throw depth.
        '''</summary>
        Public Shared ReadOnly Property HasThrowDepthText() As String
            Get
                Return ResourceManager.GetString("HasThrowDepthText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Have an inserts chain item with chain type of auto ending..
        '''</summary>
        Public Shared ReadOnly Property HaveAnEndingChainTypeAutoMenuText() As String
            Get
                Return ResourceManager.GetString("HaveAnEndingChainTypeAutoMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Have an inserts chain item with chain type of stop ending..
        '''</summary>
        Public Shared ReadOnly Property HaveAnEndingChainTypeStopMenuText() As String
            Get
                Return ResourceManager.GetString("HaveAnEndingChainTypeStopMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hide this hint.
        '''</summary>
        Public Shared ReadOnly Property HideThisHintText() As String
            Get
                Return ResourceManager.GetString("HideThisHintText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Historical based.
        '''</summary>
        Public Shared ReadOnly Property HistoricalBasedText() As String
            Get
                Return ResourceManager.GetString("HistoricalBasedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Home.
        '''</summary>
        Public Shared ReadOnly Property HomeMenuText() As String
            Get
                Return ResourceManager.GetString("HomeMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hook cannot be set to null..
        '''</summary>
        Public Shared ReadOnly Property HookCannotBeSetToNullText() As String
            Get
                Return ResourceManager.GetString("HookCannotBeSetToNullText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to hook: {0}.
        '''</summary>
        Public Shared ReadOnly Property HookColon0Text() As String
            Get
                Return ResourceManager.GetString("HookColon0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hook Initial.
        '''</summary>
        Public Shared ReadOnly Property HookInitialText() As String
            Get
                Return ResourceManager.GetString("HookInitialText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hook mode.
        '''</summary>
        Public Shared ReadOnly Property HookModeText() As String
            Get
                Return ResourceManager.GetString("HookModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hook start, middle, end times cannot be less than zero..
        '''</summary>
        Public Shared ReadOnly Property HookStartMiddleEndTimesCannotBeLessThanZeroText() As String
            Get
                Return ResourceManager.GetString("HookStartMiddleEndTimesCannotBeLessThanZeroText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hook start time cannot be greater than end time..
        '''</summary>
        Public Shared ReadOnly Property HookStartTimeCannotBeGreaterThanEndTimeText() As String
            Get
                Return ResourceManager.GetString("HookStartTimeCannotBeGreaterThanEndTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hooks.
        '''</summary>
        Public Shared ReadOnly Property HooksText() As String
            Get
                Return ResourceManager.GetString("HooksText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to { 0 }: hour already exists in scheduled log..
        '''</summary>
        Public Shared ReadOnly Property Hour0AlreadyExistsInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("Hour0AlreadyExistsInScheduledLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour cannot be found in scheduled log.
        '''</summary>
        Public Shared ReadOnly Property HourCannotBeFoundInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("HourCannotBeFoundInScheduledLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour:.
        '''</summary>
        Public Shared ReadOnly Property HourDisplayText() As String
            Get
                Return ResourceManager.GetString("HourDisplayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour duration:.
        '''</summary>
        Public Shared ReadOnly Property HourDurationColonText() As String
            Get
                Return ResourceManager.GetString("HourDurationColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to { 0 }: hour from log file {1} has been imported successfully.
        '''</summary>
        Public Shared ReadOnly Property HourFromLogFile0HasBeenImportedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("HourFromLogFile0HasBeenImportedSuccessfullyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour from pad.
        '''</summary>
        Public Shared ReadOnly Property HourFromPadText() As String
            Get
                Return ResourceManager.GetString("HourFromPadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour import.
        '''</summary>
        Public Shared ReadOnly Property HourImportText() As String
            Get
                Return ResourceManager.GetString("HourImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour in log due to be played imminently. Should advert logs be merged while filling this hour?.
        '''</summary>
        Public Shared ReadOnly Property HourInLogDueToBePlayedImminentlyShouldAdvertLogsBeMergedWhileFillingThisHourQuestionText() As String
            Get
                Return ResourceManager.GetString("HourInLogDueToBePlayedImminentlyShouldAdvertLogsBeMergedWhileFillingThisHourQuestion"& _ 
                        "Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour mode.
        '''</summary>
        Public Shared ReadOnly Property HourModeText() As String
            Get
                Return ResourceManager.GetString("HourModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour  not found.
        '''</summary>
        Public Shared ReadOnly Property HourNotFoundText() As String
            Get
                Return ResourceManager.GetString("HourNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to $langFilter(Ana,Hen,en) $term(hour restricted).
        '''</summary>
        Public Shared ReadOnly Property HourRestrictedText() As String
            Get
                Return ResourceManager.GetString("HourRestrictedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour restrictions:.
        '''</summary>
        Public Shared ReadOnly Property HourRestrictionsColonText() As String
            Get
                Return ResourceManager.GetString("HourRestrictionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set hour restrictions (if any) for the current schedule item type. Ctrl + H shortcut to access this function..
        '''</summary>
        Public Shared ReadOnly Property HourRestrictionsTooltip() As String
            Get
                Return ResourceManager.GetString("HourRestrictionsTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The hours above with a green background show the hours where this category has item plays.
        '''</summary>
        Public Shared ReadOnly Property HoursAboveWithGreenBackgroundShowHoursWhereThisCategoryHasItemPlaysText() As String
            Get
                Return ResourceManager.GetString("HoursAboveWithGreenBackgroundShowHoursWhereThisCategoryHasItemPlaysText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour summary.
        '''</summary>
        Public Shared ReadOnly Property HourSummaryText() As String
            Get
                Return ResourceManager.GetString("HourSummaryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to How many in that range do you want to add (maximum {0})?.
        '''</summary>
        Public Shared ReadOnly Property HowManyInThatRangeDoYouWantToAddMaximum0QuestionText() As String
            Get
                Return ResourceManager.GetString("HowManyInThatRangeDoYouWantToAddMaximum0QuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to How many seconds of first item to play before, when recording new voice link?.
        '''</summary>
        Public Shared ReadOnly Property HowManySecondsFirstItemToPlayBeforeWhenRecordingNewVoiceLinkTooltip() As String
            Get
                Return ResourceManager.GetString("HowManySecondsFirstItemToPlayBeforeWhenRecordingNewVoiceLinkTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to How many seconds of noise do you want to insert?.
        '''</summary>
        Public Shared ReadOnly Property HowManySecondsOfNoiseDoYouWantToInsertPromptText() As String
            Get
                Return ResourceManager.GetString("HowManySecondsOfNoiseDoYouWantToInsertPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to How many seconds of silence to insert?.
        '''</summary>
        Public Shared ReadOnly Property HowManySecondsOfSilenceToInsertPromptText() As String
            Get
                Return ResourceManager.GetString("HowManySecondsOfSilenceToInsertPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to How many seconds to show before end of first item, after last item?.
        '''</summary>
        Public Shared ReadOnly Property HowManySecondsToShowBeforeEndFirstItemAfterLastItemTooltip() As String
            Get
                Return ResourceManager.GetString("HowManySecondsToShowBeforeEndFirstItemAfterLastItemTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to If specified, this advert will be scheduled at start of break, regardless of when break occurs..
        '''</summary>
        Public Shared ReadOnly Property IfSpecifiedThisAdvertWillBeScheduledAtStartOfBreakText() As String
            Get
                Return ResourceManager.GetString("IfSpecifiedThisAdvertWillBeScheduledAtStartOfBreakText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ignore mixer events when station in autofade mode.
        '''</summary>
        Public Shared ReadOnly Property IgnoreMixerEventsWhenStationInAutofadeModeText() As String
            Get
                Return ResourceManager.GetString("IgnoreMixerEventsWhenStationInAutofadeModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Image(s):.
        '''</summary>
        Public Shared ReadOnly Property ImageColonText() As String
            Get
                Return ResourceManager.GetString("ImageColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Image has been added from clipboard..
        '''</summary>
        Public Shared ReadOnly Property ImageHasBeenAddedFromClipboardText() As String
            Get
                Return ResourceManager.GetString("ImageHasBeenAddedFromClipboardText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Images.
        '''</summary>
        Public Shared ReadOnly Property ImagesText() As String
            Get
                Return ResourceManager.GetString("ImagesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Immediately play the item in the first available player that is physically placed next to this cart wall.
        '''</summary>
        Public Shared ReadOnly Property ImmediatelyPlayTheItemInTheFirstAvailablePlayerText() As String
            Get
                Return ResourceManager.GetString("ImmediatelyPlayTheItemInTheFirstAvailablePlayerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import additional song link attributes:.
        '''</summary>
        Public Shared ReadOnly Property ImportAdditionalSongLinkAttributesColonText() As String
            Get
                Return ResourceManager.GetString("ImportAdditionalSongLinkAttributesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import album title (songs only).
        '''</summary>
        Public Shared ReadOnly Property ImportAlbumTitleSongsOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportAlbumTitleSongsOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import an entire _log file...
        '''</summary>
        Public Shared ReadOnly Property ImportAnEntireLogFileMenuText() As String
            Get
                Return ResourceManager.GetString("ImportAnEntireLogFileMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Important!
        '''
        '''Your support contract expired. May be charged an ad-hoc support charge.
        '''
        '''Discuss renewing your support contract?.
        '''</summary>
        Public Shared ReadOnly Property ImportantYourSupportContractExpiredMayBeChargedAnAdHocSupportChargeDiscussRenewingYourSupportContractQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportantYourSupportContractExpiredMayBeChargedAnAdHocSupportChargeDiscussRenewingYo"& _ 
                        "urSupportContractQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import artist groups from an AutoTrack database.
        '''</summary>
        Public Shared ReadOnly Property ImportArtistGroupsFromAnAutotrackDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportArtistGroupsFromAnAutotrackDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import artist groups from an RCS Selector database.
        '''</summary>
        Public Shared ReadOnly Property ImportArtistGroupsFromAnRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportArtistGroupsFromAnRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import artist groups from file....
        '''</summary>
        Public Shared ReadOnly Property ImportArtistGroupsFromFileText() As String
            Get
                Return ResourceManager.GetString("ImportArtistGroupsFromFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import artist groups from a Myriad V4 SE database.
        '''</summary>
        Public Shared ReadOnly Property ImportArtistGroupsFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportArtistGroupsFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import artist/s (songs only).
        '''</summary>
        Public Shared ReadOnly Property ImportArtistSSongsOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportArtistSSongsOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import bound items (songs from AutoTrack Pro only).
        '''</summary>
        Public Shared ReadOnly Property ImportBoundItemsSongsFromAutotrackProOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportBoundItemsSongsFromAutotrackProOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import category or alternate category.
        '''</summary>
        Public Shared ReadOnly Property ImportCategoryAlternateCategoryText() As String
            Get
                Return ResourceManager.GetString("ImportCategoryAlternateCategoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import Characteristics: energy, tempo, texture, mood, burnout.
        '''</summary>
        Public Shared ReadOnly Property ImportCharacteristicsEnergyTempoTextureMoodBurnoutText() As String
            Get
                Return ResourceManager.GetString("ImportCharacteristicsEnergyTempoTextureMoodBurnoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import collisions.
        '''</summary>
        Public Shared ReadOnly Property ImportCollisionsText() As String
            Get
                Return ResourceManager.GetString("ImportCollisionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import Composer.
        '''</summary>
        Public Shared ReadOnly Property ImportComposerText() As String
            Get
                Return ResourceManager.GetString("ImportComposerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import contact as advertiser.
        '''</summary>
        Public Shared ReadOnly Property ImportContactAsAdvertiserText() As String
            Get
                Return ResourceManager.GetString("ImportContactAsAdvertiserText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import copyright, title.
        '''</summary>
        Public Shared ReadOnly Property ImportCopyrightTitleText() As String
            Get
                Return ResourceManager.GetString("ImportCopyrightTitleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import description (links only).
        '''</summary>
        Public Shared ReadOnly Property ImportDescriptionLinksOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportDescriptionLinksOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import display as/by (songs only).
        '''</summary>
        Public Shared ReadOnly Property ImportDisplayAsBySongsOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportDisplayAsBySongsOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import era.
        '''</summary>
        Public Shared ReadOnly Property ImportEraText() As String
            Get
                Return ResourceManager.GetString("ImportEraText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ( {0} ): importer group could not be found to be deleted..
        '''</summary>
        Public Shared ReadOnly Property ImporterGroupCouldNotBeFoundToBeDeletedText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupCouldNotBeFoundToBeDeletedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ( {0} ): importer group could not be found to have downloaded audio list cleared..
        '''</summary>
        Public Shared ReadOnly Property ImporterGroupCouldNotBeFoundToHaveDownloadedAudioListClearedText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupCouldNotBeFoundToHaveDownloadedAudioListClearedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import—Delete.
        '''</summary>
        Public Shared ReadOnly Property ImportExportDeleteText() As String
            Get
                Return ResourceManager.GetString("ImportExportDeleteText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import—Publish.
        '''</summary>
        Public Shared ReadOnly Property ImportExportPublishText() As String
            Get
                Return ResourceManager.GetString("ImportExportPublishText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import external linked media files after switching from external playout mode.
        '''</summary>
        Public Shared ReadOnly Property ImportExternalLinkedMediaFilesAfterSwitchingFromExternalPlayoutModeText() As String
            Get
                Return ResourceManager.GetString("ImportExternalLinkedMediaFilesAfterSwitchingFromExternalPlayoutModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import external media files....
        '''</summary>
        Public Shared ReadOnly Property ImportExternalMediaFilesText() As String
            Get
                Return ResourceManager.GetString("ImportExternalMediaFilesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to File could not be staged as you have run out available space..
        '''</summary>
        Public Shared ReadOnly Property ImportFileCouldNotBeStagedAsYouHaveRunOutAvailableSpaceText() As String
            Get
                Return ResourceManager.GetString("ImportFileCouldNotBeStagedAsYouHaveRunOutAvailableSpaceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Immediately import an existing media file into the system without importing any media meta data..
        '''</summary>
        Public Shared ReadOnly Property ImportFileCtrlITooltip() As String
            Get
                Return ResourceManager.GetString("ImportFileCtrlITooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import files onto media wall.
        '''</summary>
        Public Shared ReadOnly Property ImportFilesOntoMediaWallText() As String
            Get
                Return ResourceManager.GetString("ImportFilesOntoMediaWallText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import files results:.
        '''</summary>
        Public Shared ReadOnly Property ImportFilesResultsColonText() As String
            Get
                Return ResourceManager.GetString("ImportFilesResultsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import files using import wizard (Ctrl + Shift + I)....
        '''</summary>
        Public Shared ReadOnly Property ImportFilesUsingImportWizardCtrlShiftITooltip() As String
            Get
                Return ResourceManager.GetString("ImportFilesUsingImportWizardCtrlShiftITooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import file.
        '''</summary>
        Public Shared ReadOnly Property ImportFileText() As String
            Get
                Return ResourceManager.GetString("ImportFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import Gender.
        '''</summary>
        Public Shared ReadOnly Property ImportGenderText() As String
            Get
                Return ResourceManager.GetString("ImportGenderText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import hour restrictions (reset to allowed to be scheduled)....
        '''</summary>
        Public Shared ReadOnly Property ImportHourRestrictionsResetAllowedToBeScheduledText() As String
            Get
                Return ResourceManager.GetString("ImportHourRestrictionsResetAllowedToBeScheduledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import information from Advert Manager V4 (Advert Manager SE) for selected media items....
        '''</summary>
        Public Shared ReadOnly Property ImportInformationFromAdvertManagerV4AdvertManagerSeForSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ImportInformationFromAdvertManagerV4AdvertManagerSeForSelectedMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import information from Autotrack V4 (Autotrack SE) for selected media items....
        '''</summary>
        Public Shared ReadOnly Property ImportInformationFromAutotrackV4AutotrackSeForSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ImportInformationFromAutotrackV4AutotrackSeForSelectedMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import information from Advert Manager V4 (Advert Manager SE)....
        '''</summary>
        Public Shared ReadOnly Property ImportInformationFromMyriadAdvertManagerV4SeText() As String
            Get
                Return ResourceManager.GetString("ImportInformationFromMyriadAdvertManagerV4SeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import information from Autotrack V4 (Autotrack SE)....
        '''</summary>
        Public Shared ReadOnly Property ImportInformationFromMyriadAutotrackV4SeText() As String
            Get
                Return ResourceManager.GetString("ImportInformationFromMyriadAutotrackV4SeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import information from.
        '''</summary>
        Public Shared ReadOnly Property ImportInformationFromText() As String
            Get
                Return ResourceManager.GetString("ImportInformationFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing advert log....
        '''</summary>
        Public Shared ReadOnly Property ImportingAdvertLogEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingAdvertLogEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing any items created since {0}.
        '''</summary>
        Public Shared ReadOnly Property ImportingAnyItemsCreatedSinceValueText() As String
            Get
                Return ResourceManager.GetString("ImportingAnyItemsCreatedSinceValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing any items modified since {0}.
        '''</summary>
        Public Shared ReadOnly Property ImportingAnyItemsModifiedSinceValueText() As String
            Get
                Return ResourceManager.GetString("ImportingAnyItemsModifiedSinceValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing entire file into log....
        '''</summary>
        Public Shared ReadOnly Property ImportingEntireFileIntoLogEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingEntireFileIntoLogEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing from {0} to {1}.
        '''</summary>
        Public Shared ReadOnly Property ImportingFromValueToValueText() As String
            Get
                Return ResourceManager.GetString("ImportingFromValueToValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing hour....
        '''</summary>
        Public Shared ReadOnly Property ImportingHourEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingHourEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing info from AutoTrack (in progress)....
        '''</summary>
        Public Shared ReadOnly Property ImportingInfoFromAutoTrackText() As String
            Get
                Return ResourceManager.GetString("ImportingInfoFromAutoTrackText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing into item &quot;{0}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportingIntoItemValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingIntoItemValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing items created since {0} was last checked.
        '''</summary>
        Public Shared ReadOnly Property ImportingItemsCreatedSinceValueWasLastCheckedText() As String
            Get
                Return ResourceManager.GetString("ImportingItemsCreatedSinceValueWasLastCheckedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing items modified since {0} was last checked.
        '''</summary>
        Public Shared ReadOnly Property ImportingItemsModifiedSinceValueWasLastCheckedText() As String
            Get
                Return ResourceManager.GetString("ImportingItemsModifiedSinceValueWasLastCheckedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing layout file &quot;{0}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportingLayoutFile0Text() As String
            Get
                Return ResourceManager.GetString("ImportingLayoutFile0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing main log....
        '''</summary>
        Public Shared ReadOnly Property ImportingMainLogEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingMainLogEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing media....
        '''</summary>
        Public Shared ReadOnly Property ImportingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingMediaEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing media info from AutoTrack (in progress)....
        '''</summary>
        Public Shared ReadOnly Property ImportingMediaInfoFromAutoTrackText() As String
            Get
                Return ResourceManager.GetString("ImportingMediaInfoFromAutoTrackText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing media items from a list file..
        '''</summary>
        Public Shared ReadOnly Property ImportingMediaItemsFromAListFileText() As String
            Get
                Return ResourceManager.GetString("ImportingMediaItemsFromAListFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing orphaned media items.
        '''</summary>
        Public Shared ReadOnly Property ImportingOrphanedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ImportingOrphanedMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing pad mixdown....
        '''</summary>
        Public Shared ReadOnly Property ImportingPadMixdownEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingPadMixdownEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media file into &quot;{0}&quot; by task....
        '''</summary>
        Public Shared ReadOnly Property ImportingStagedMediaFileIntoValueByTaskText() As String
            Get
                Return ResourceManager.GetString("ImportingStagedMediaFileIntoValueByTaskText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media file {0}, into &quot;{1}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportingStagedMediaFileValueIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportingStagedMediaFileValueIntoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media image file into &quot;{0}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportingStagedMediaImageFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportingStagedMediaImageFileIntoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing value info from AutoTrack (in progress)....
        '''</summary>
        Public Shared ReadOnly Property ImportingValueInfoFromAutoTrackText() As String
            Get
                Return ResourceManager.GetString("ImportingValueInfoFromAutoTrackText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing value quotes....
        '''</summary>
        Public Shared ReadOnly Property ImportingValueQuotesEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingValueQuotesEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import ISRC.
        '''</summary>
        Public Shared ReadOnly Property ImportIsrcText() As String
            Get
                Return ResourceManager.GetString("ImportIsrcText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (Import item type -&gt; eg. song or link).
        '''</summary>
        Public Shared ReadOnly Property ImportItemTypeEGSongOrLinkText() As String
            Get
                Return ResourceManager.GetString("ImportItemTypeEGSongOrLinkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import Licence.
        '''</summary>
        Public Shared ReadOnly Property ImportLicenseText() As String
            Get
                Return ResourceManager.GetString("ImportLicenseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import link, followed by attributes (links from AutoTrack Pro only).
        '''</summary>
        Public Shared ReadOnly Property ImportLinkFollowedByAttributesLinksFromAutotrackProOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportLinkFollowedByAttributesLinksFromAutotrackProOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import lyricist.
        '''</summary>
        Public Shared ReadOnly Property ImportLyricistText() As String
            Get
                Return ResourceManager.GetString("ImportLyricistText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Immediately import an existing media file onto media wall and then automatically import any media meta data stored within media file itself..
        '''</summary>
        Public Shared ReadOnly Property ImportMediaItemFileOntoMediawallTooltip() As String
            Get
                Return ResourceManager.GetString("ImportMediaItemFileOntoMediawallTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import _media pack....
        '''</summary>
        Public Shared ReadOnly Property ImportMediaPackMenuText() As String
            Get
                Return ResourceManager.GetString("ImportMediaPackMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import...
        '''</summary>
        Public Shared ReadOnly Property ImportMenuText() As String
            Get
                Return ResourceManager.GetString("ImportMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import C:\DARRTS\Backup* into location where locations are prompted?.
        '''</summary>
        Public Shared ReadOnly Property ImportMyriadV4FileLocationsPromptText() As String
            Get
                Return ResourceManager.GetString("ImportMyriadV4FileLocationsPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import notes.
        '''</summary>
        Public Shared ReadOnly Property ImportNotesText() As String
            Get
                Return ResourceManager.GetString("ImportNotesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import now playing info from a .cue file..
        '''</summary>
        Public Shared ReadOnly Property ImportNowPlayingInformationFromCueFileTooltip() As String
            Get
                Return ResourceManager.GetString("ImportNowPlayingInformationFromCueFileTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import one or more files using import wizard to handle any missing media information as well..
        '''</summary>
        Public Shared ReadOnly Property ImportOneOrMoreFilesUsingImportWizardTooltip() As String
            Get
                Return ResourceManager.GetString("ImportOneOrMoreFilesUsingImportWizardTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import orphaned media item: ({0}).
        '''</summary>
        Public Shared ReadOnly Property ImportOrphanedMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("ImportOrphanedMediaItemValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import orphan.
        '''</summary>
        Public Shared ReadOnly Property ImportOrphanText() As String
            Get
                Return ResourceManager.GetString("ImportOrphanText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import other collisions information-allow same contacts/adverts in same break.
        '''</summary>
        Public Shared ReadOnly Property ImportOtherCollisionsInformationAllowSameContactsAdvertsInSameBreakText() As String
            Get
                Return ResourceManager.GetString("ImportOtherCollisionsInformationAllowSameContactsAdvertsInSameBreakText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import pad mixdown.
        '''</summary>
        Public Shared ReadOnly Property ImportPadMixDownText() As String
            Get
                Return ResourceManager.GetString("ImportPadMixDownText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import performer.
        '''</summary>
        Public Shared ReadOnly Property ImportPerformerText() As String
            Get
                Return ResourceManager.GetString("ImportPerformerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import &quot;play as sweeper&quot; links (links only).
        '''</summary>
        Public Shared ReadOnly Property ImportPlayAsSweeperLinksOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportPlayAsSweeperLinksOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import promoter.
        '''</summary>
        Public Shared ReadOnly Property ImportPromoterText() As String
            Get
                Return ResourceManager.GetString("ImportPromoterText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import publisher.
        '''</summary>
        Public Shared ReadOnly Property ImportPublisherText() As String
            Get
                Return ResourceManager.GetString("ImportPublisherText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import recording number.
        '''</summary>
        Public Shared ReadOnly Property ImportRecordingNumberText() As String
            Get
                Return ResourceManager.GetString("ImportRecordingNumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import recorded on.
        '''</summary>
        Public Shared ReadOnly Property ImportRecordLabelText() As String
            Get
                Return ResourceManager.GetString("ImportRecordLabelText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Imports all artist groups from file, automatically creating any missing artists..
        '''</summary>
        Public Shared ReadOnly Property ImportsAllArtistGroupsFromFileAutomaticallyCreatingAnyMissingArtistsText() As String
            Get
                Return ResourceManager.GetString("ImportsAllArtistGroupsFromFileAutomaticallyCreatingAnyMissingArtistsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing Scheduled advert log from log files.
        '''</summary>
        Public Shared ReadOnly Property ImportScheduledAdvertLogFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("ImportScheduledAdvertLogFromLogFilesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import Scheduling: hour(s), pattern, plays.
        '''</summary>
        Public Shared ReadOnly Property ImportSchedulingHoursPatternPlaysText() As String
            Get
                Return ResourceManager.GetString("ImportSchedulingHoursPatternPlaysText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Imports file into first available media ID in selected item types range..
        '''</summary>
        Public Shared ReadOnly Property ImportsFileIntoFirstAvailableMediaIdInSelectedItemTypesRangeText() As String
            Get
                Return ResourceManager.GetString("ImportsFileIntoFirstAvailableMediaIdInSelectedItemTypesRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import a &amp;single hour from a log file...
        '''</summary>
        Public Shared ReadOnly Property ImportSingleHourFromLogFileMenuText() As String
            Get
                Return ResourceManager.GetString("ImportSingleHourFromLogFileMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Imports orphaned media file that has been detected into this media item on media wall..
        '''</summary>
        Public Shared ReadOnly Property ImportsOrphanedMediaFileThatHasBeenDetectedIntoThisMediaItemOnMediawallMenuText() As String
            Get
                Return ResourceManager.GetString("ImportsOrphanedMediaFileThatHasBeenDetectedIntoThisMediaItemOnMediawallMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media file into &quot;{0}&quot; failed..
        '''</summary>
        Public Shared ReadOnly Property ImportStagedMediaFile0IntoFailedText() As String
            Get
                Return ResourceManager.GetString("ImportStagedMediaFile0IntoFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media file {0}, into &quot;{1}&quot; failed..
        '''</summary>
        Public Shared ReadOnly Property ImportStagedMediaFileValueIntoValueFailedText() As String
            Get
                Return ResourceManager.GetString("ImportStagedMediaFileValueIntoValueFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media file {0}, into &quot;{1}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportStagedMediaFileValueIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportStagedMediaFileValueIntoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media image file into &quot;{0}&quot; failed..
        '''</summary>
        Public Shared ReadOnly Property ImportStagedMediaImageFileIntoValueFailedText() As String
            Get
                Return ResourceManager.GetString("ImportStagedMediaImageFileIntoValueFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged media image file into &quot;{0}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportStagedMediaImageFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportStagedMediaImageFileIntoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged transport file {0}, into &quot;{1}&quot; failed..
        '''</summary>
        Public Shared ReadOnly Property ImportStagedTransportFile0IntoFailedText() As String
            Get
                Return ResourceManager.GetString("ImportStagedTransportFile0IntoFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged transport file into &quot;{0}&quot; failed..
        '''</summary>
        Public Shared ReadOnly Property ImportStagedTransportFileIntoValueFailedText() As String
            Get
                Return ResourceManager.GetString("ImportStagedTransportFileIntoValueFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing staged transport file into &quot;{0}&quot;....
        '''</summary>
        Public Shared ReadOnly Property ImportStagedTransportFileIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportStagedTransportFileIntoValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import start &amp;end dates.
        '''</summary>
        Public Shared ReadOnly Property ImportStartEndDatesText() As String
            Get
                Return ResourceManager.GetString("ImportStartEndDatesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import start, end &amp; delete dates.
        '''</summary>
        Public Shared ReadOnly Property ImportStartEndDeleteDatesText() As String
            Get
                Return ResourceManager.GetString("ImportStartEndDeleteDatesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import styles (as tags) (songs only).
        '''</summary>
        Public Shared ReadOnly Property ImportStylesAsTagsSongsOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportStylesAsTagsSongsOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import their reference as description.
        '''</summary>
        Public Shared ReadOnly Property ImportTheirReferenceAsDescriptionText() As String
            Get
                Return ResourceManager.GetString("ImportTheirReferenceAsDescriptionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import throw depth (AutoTrack Pro only).
        '''</summary>
        Public Shared ReadOnly Property ImportThrowDepthAutotrackProOnlyText() As String
            Get
                Return ResourceManager.GetString("ImportThrowDepthAutotrackProOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import title.
        '''</summary>
        Public Shared ReadOnly Property ImportTitleText() As String
            Get
                Return ResourceManager.GetString("ImportTitleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import type.
        '''</summary>
        Public Shared ReadOnly Property ImportTypeText() As String
            Get
                Return ResourceManager.GetString("ImportTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import _wizard....
        '''</summary>
        Public Shared ReadOnly Property ImportWizardMenuText() As String
            Get
                Return ResourceManager.GetString("ImportWizardMenuText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import year—as first release year.
        '''</summary>
        Public Shared ReadOnly Property ImportYearAsFirstReleaseYearText() As String
            Get
                Return ResourceManager.GetString("ImportYearAsFirstReleaseYearText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to In autofade mode:.
        '''</summary>
        Public Shared ReadOnly Property InAutofadeModeColonText() As String
            Get
                Return ResourceManager.GetString("InAutofadeModeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to In autofade mode....
        '''</summary>
        Public Shared ReadOnly Property InAutofadeModeText() As String
            Get
                Return ResourceManager.GetString("InAutofadeModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include blanks.
        '''</summary>
        Public Shared ReadOnly Property IncludeBlanksTooltip() As String
            Get
                Return ResourceManager.GetString("IncludeBlanksTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include date/hour restricted items.
        '''</summary>
        Public Shared ReadOnly Property IncludeDateHourRestrictedItemsText() As String
            Get
                Return ResourceManager.GetString("IncludeDateHourRestrictedItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include date/hour restricted ....
        '''</summary>
        Public Shared ReadOnly Property IncludeDateHourRestrictedText() As String
            Get
                Return ResourceManager.GetString("IncludeDateHourRestrictedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include items where value empty option..
        '''</summary>
        Public Shared ReadOnly Property IncludeItemsWhereValueEmptyTooltip() As String
            Get
                Return ResourceManager.GetString("IncludeItemsWhereValueEmptyTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Include items that are restricted from being used (scheduled) for date/hour currently being used (eg. before start date/time or restricted before 9PM ETC)..
        '''</summary>
        Public Shared ReadOnly Property IncludesItemsThatAreRestrictedFromBeingUsedScheduledForDateHourCurrentlyBeingUsedEGBeforeStartDateTimeOrRestrictedBefore9PmText() As String
            Get
                Return ResourceManager.GetString("IncludesItemsThatAreRestrictedFromBeingUsedScheduledForDateHourCurrentlyBeingUsedEGB"& _ 
                        "eforeStartDateTimeOrRestrictedBefore9PmText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Info:.
        '''</summary>
        Public Shared ReadOnly Property InfoColonText() As String
            Get
                Return ResourceManager.GetString("InfoColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Info notes.
        '''</summary>
        Public Shared ReadOnly Property InfoNotesText() As String
            Get
                Return ResourceManager.GetString("InfoNotesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Info research.
        '''</summary>
        Public Shared ReadOnly Property InfoResearchText() As String
            Get
                Return ResourceManager.GetString("InfoResearchText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information could not be read from database..
        '''</summary>
        Public Shared ReadOnly Property InformationCouldNotBeReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("InformationCouldNotBeReadFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information has been saved..
        '''</summary>
        Public Shared ReadOnly Property InformationHasBeenSavedText() As String
            Get
                Return ResourceManager.GetString("InformationHasBeenSavedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information to import from Myriad Advert Manager V4 (SE)?.
        '''</summary>
        Public Shared ReadOnly Property InformationToImportFromMyriadAdvertManagerV4SeText() As String
            Get
                Return ResourceManager.GetString("InformationToImportFromMyriadAdvertManagerV4SeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information to with which to import from Myriad Autotrack V4 (SE)?.
        '''</summary>
        Public Shared ReadOnly Property InformationToImportFromMyriadAutotrackV4SeText() As String
            Get
                Return ResourceManager.GetString("InformationToImportFromMyriadAutotrackV4SeText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
