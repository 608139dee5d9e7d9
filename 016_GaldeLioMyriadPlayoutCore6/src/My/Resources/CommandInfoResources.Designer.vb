Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class CommandInfoResources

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadPlayoutCore6.CommandInfoResources", GetType(CommandInfoResources).Assembly)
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

        Public Shared ReadOnly Property AbandonsRecordingText() As String
            Get
                Return ResourceManager.GetString("AbandonsRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddsOneOrMoreNumbersToAnInitialNumberText() As String
            Get
                Return ResourceManager.GetString("AddsOneOrMoreNumbersToAnInitialNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppendsSpecifiedMediaItemToEndPadText() As String
            Get
                Return ResourceManager.GetString("AppendsSpecifiedMediaItemToEndPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CallUrlWithAnHttpGetText() As String
            Get
                Return ResourceManager.GetString("CallUrlWithAnHttpGetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CancelAnyActiveLogTransfertoThatUnderwayText() As String
            Get
                Return ResourceManager.GetString("CancelAnyActiveLogTransfertoThatUnderwayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeEndingChainSpecifiedItemFromQaeText() As String
            Get
                Return ResourceManager.GetString("ChangeEndingChainSpecifiedItemFromQaeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesChaintypeLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("ChangesChaintypeLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesCurrentScheduledLogPlaybackModeText() As String
            Get
                Return ResourceManager.GetString("ChangesCurrentScheduledLogPlaybackModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesPreviewModePlayerText() As String
            Get
                Return ResourceManager.GetString("ChangesPreviewModePlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangesRecorderThatWasStartedWithStartmodeWaitforresumeToLeveltriggerInsteadText() As String
            Get
                Return ResourceManager.GetString("ChangesRecorderThatWasStartedWithStartmodeWaitforresumeToLeveltriggerInsteadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksAnyUserLoggedInToMyriadPlayoutReturnsTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("ChecksAnyUserLoggedInToMyriadPlayoutReturnsTrueOrFalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksNoUserLoggedInToMyriadPlayoutIEAllUsersAreLoggedOutReturnsTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("ChecksNoUserLoggedInToMyriadPlayoutIEAllUsersAreLoggedOutReturnsTrueOrFalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksSpecificUserLoggedInToMyriadPlayoutReturnsTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("ChecksSpecificUserLoggedInToMyriadPlayoutReturnsTrueOrFalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksSpecifiedMediaItemCurrentlyEmptyReturnsTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("ChecksSpecifiedMediaItemCurrentlyEmptyReturnsTrueOrFalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksSpecifiedMediaItemCurrentlyInUseReturnsTrueOrFalseText() As String
            Get
                Return ResourceManager.GetString("ChecksSpecifiedMediaItemCurrentlyInUseReturnsTrueOrFalseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChecksThatAllItemsArePreCuedInQaeReadyToPlayText() As String
            Get
                Return ResourceManager.GetString("ChecksThatAllItemsArePreCuedInQaeReadyToPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearsPadText() As String
            Get
                Return ResourceManager.GetString("ClearsPadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesAnyItemsInAllPlayersText() As String
            Get
                Return ResourceManager.GetString("ClosesAnyItemsInAllPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesAnyItemsThatHaveFinishedInQaeAreStillRunningInBackgroundEGLongRunningAudioBedsText() As String
            Get
                Return ResourceManager.GetString("ClosesAnyItemsThatHaveFinishedInQaeAreStillRunningInBackgroundEGLongRunningAudioBedsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CloseSpecifiedMediaItemText() As String
            Get
                Return ResourceManager.GetString("CloseSpecifiedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesPlayerText() As String
            Get
                Return ResourceManager.GetString("ClosesPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesPopupSegueEditorText() As String
            Get
                Return ResourceManager.GetString("ClosesPopupSegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesSavesCurrentRecordingText() As String
            Get
                Return ResourceManager.GetString("ClosesSavesCurrentRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClosesSpecifiedStationSetStationidTo1ToCloseAnyOpenStationText() As String
            Get
                Return ResourceManager.GetString("ClosesSpecifiedStationSetStationidTo1ToCloseAnyOpenStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandDidNotRunCorrectlyResponseFromCommandProcessorWasText() As String
            Get
                Return ResourceManager.GetString("CommandDidNotRunCorrectlyResponseFromCommandProcessorWasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommandExampleMediaImportFileComment2() As String
            Get
                Return ResourceManager.GetString("CommandExampleMediaImportFileComment2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopiesAnHourFromScheduleLogToAnotherHourInSameStationOrDifferentStationText() As String
            Get
                Return ResourceManager.GetString("CopiesAnHourFromScheduleLogToAnotherHourInSameStationOrDifferentStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopiesItemInSpecifiedSourcemediaidToDestmediaidText() As String
            Get
                Return ResourceManager.GetString("CopiesItemInSpecifiedSourcemediaidToDestmediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyPreviousHourToTomorrow7HoursLaterInSameStationText() As String
            Get
                Return ResourceManager.GetString("CopyPreviousHourToTomorrow7HoursLaterInSameStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesNewAiVoiceLinkUsingSuppliedScriptSavesAudioIntoSpecifiedMediaItemText() As String
            Get
                Return ResourceManager.GetString("CreatesNewAiVoiceLinkUsingSuppliedScriptSavesAudioIntoSpecifiedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatesNewAiVoiceLinkUsingSuppliedScriptThenChecksSpecifiedMediaItemOnlyUpdatesScriptHasChangedText() As String
            Get
                Return ResourceManager.GetString("CreatesNewAiVoiceLinkUsingSuppliedScriptThenChecksSpecifiedMediaItemOnlyUpdatesScriptHasChange" &
                        "dText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesExtroLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("CuesExtroLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesFavouriteIntoPlayerText() As String
            Get
                Return ResourceManager.GetString("CuesFavouriteIntoPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesHookLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("CuesHookLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesSelectedItemInLogViewText() As String
            Get
                Return ResourceManager.GetString("CuesSelectedItemInLogViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesSpecifiedAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("CuesSpecifiedAdvertBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesSpecifiedMediaItemText() As String
            Get
                Return ResourceManager.GetString("CuesSpecifiedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuesSpecifiedSplitGroupText() As String
            Get
                Return ResourceManager.GetString("CuesSpecifiedSplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletesItemInSpecifiedMediaIdText() As String
            Get
                Return ResourceManager.GetString("DeletesItemInSpecifiedMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletesSelectedItemInLogViewText() As String
            Get
                Return ResourceManager.GetString("DeletesSelectedItemInLogViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletesSpecifiedHourFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("DeletesSpecifiedHourFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheListOfAvailableCommandsErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheListOfAvailableCommandsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DividesAnInitialNumberByOneOrMoreNumbersText() As String
            Get
                Return ResourceManager.GetString("DividesAnInitialNumberByOneOrMoreNumbersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadFileFromWebServerUsingHttpWithOptionalUsernamePasswordText() As String
            Get
                Return ResourceManager.GetString("DownloadFileFromWebServerUsingHttpWithOptionalUsernamePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadFileFromWebsiteUsingTomorrowsDateAsFilenameText() As String
            Get
                Return ResourceManager.GetString("DownloadFileFromWebsiteUsingTomorrowsDateAsFilenameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadImportNewsBulletinFromWebsiteText() As String
            Get
                Return ResourceManager.GetString("DownloadImportNewsBulletinFromWebsiteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpsAllPlayingAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("DumpsAllPlayingAdvertBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpsAllSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("DumpsAllSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpsSpecifiedAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("DumpsSpecifiedAdvertBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpsSpecifiedItemFromQaeText() As String
            Get
                Return ResourceManager.GetString("DumpsSpecifiedItemFromQaeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DumpsSpecifiedSplitGroupText() As String
            Get
                Return ResourceManager.GetString("DumpsSpecifiedSplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExternalOpenCommandsAreNotEnabledText() As String
            Get
                Return ResourceManager.GetString("ExternalOpenCommandsAreNotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadesOutAnyItemsThatHaveFinishedInQaeAreStillRunningInBackgroundEGLongRunningAudioBedsText() As String
            Get
                Return ResourceManager.GetString("FadesOutAnyItemsThatHaveFinishedInQaeAreStillRunningInBackgroundEGLongRunningAudioBedsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadesOutPlayerText() As String
            Get
                Return ResourceManager.GetString("FadesOutPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadesOutSpecifiedMediaItemText() As String
            Get
                Return ResourceManager.GetString("FadesOutSpecifiedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadesPlayerToSpecifiedVolumeText() As String
            Get
                Return ResourceManager.GetString("FadesPlayerToSpecifiedVolumeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FadesSpecifiedMediaItemToSpecifiedVolumeText() As String
            Get
                Return ResourceManager.GetString("FadesSpecifiedMediaItemToSpecifiedVolumeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsFaderPositionSpecifiedChannelText() As String
            Get
                Return ResourceManager.GetString("GetsFaderPositionSpecifiedChannelText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsFaderPositionSpecifiedMicPlayerOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("GetsFaderPositionSpecifiedMicPlayerOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsFaderPositionSpecifiedMyriadPlayerOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("GetsFaderPositionSpecifiedMyriadPlayerOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsInformationAboutAllAvailableVoicesFromStationVoiceProviderSortedByLocaleText() As String
            Get
                Return ResourceManager.GetString("GetsInformationAboutAllAvailableVoicesFromStationVoiceProviderSortedByLocaleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsInformationAboutCurrentlySelectedStationDefaultVoiceText() As String
            Get
                Return ResourceManager.GetString("GetsInformationAboutCurrentlySelectedStationDefaultVoiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetsStateSpecifiedLineText() As String
            Get
                Return ResourceManager.GetString("GetsStateSpecifiedLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportMediaFileIntoSpecificMediaIdText() As String
            Get
                Return ResourceManager.GetString("ImportMediaFileIntoSpecificMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportsMediaFileIntoSpecifiedMediaIdText() As String
            Get
                Return ResourceManager.GetString("ImportsMediaFileIntoSpecifiedMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpsLogViewToNearestHourStartToCurrentClockTimeText() As String
            Get
                Return ResourceManager.GetString("JumpsLogViewToNearestHourStartToCurrentClockTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpsLogViewToNowText() As String
            Get
                Return ResourceManager.GetString("JumpsLogViewToNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpsLogViewToSpecifiedTimeText() As String
            Get
                Return ResourceManager.GetString("JumpsLogViewToSpecifiedTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpsLogViewToStartCurrentPreviousHourText() As String
            Get
                Return ResourceManager.GetString("JumpsLogViewToStartCurrentPreviousHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JumpsLogViewToStartNextHourText() As String
            Get
                Return ResourceManager.GetString("JumpsLogViewToStartNextHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManuallySetNowPlayingInformationOnGaldeLioEncoderText() As String
            Get
                Return ResourceManager.GetString("ManuallySetNowPlayingInformationOnGaldeLioEncoderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWriteFirstNoteDefaultTitleText() As String
            Get
                Return ResourceManager.GetString("MediaWriteFirstNoteDefaultTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MergesAdvertsIntoRangeHoursInScheduleText() As String
            Get
                Return ResourceManager.GetString("MergesAdvertsIntoRangeHoursInScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerCommandsNotSupportedInThisProductText() As String
            Get
                Return ResourceManager.GetString("MixerCommandsNotSupportedInThisProductText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MovesItemInSpecifiedSourcemediaidToDestmediaidText() As String
            Get
                Return ResourceManager.GetString("MovesItemInSpecifiedSourcemediaidToDestmediaidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultipliesAnInitialNumberByOneOrMoreNumbersText() As String
            Get
                Return ResourceManager.GetString("MultipliesAnInitialNumberByOneOrMoreNumbersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MutesAllPlayersWithOptionalFadeOutDurationInMillisecondsText() As String
            Get
                Return ResourceManager.GetString("MutesAllPlayersWithOptionalFadeOutDurationInMillisecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensAnApplicationOpensFileExternallySpecifyingWindowStyleText() As String
            Get
                Return ResourceManager.GetString("OpensAnApplicationOpensFileExternallySpecifyingWindowStyleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensAnApplicationOpensFileExternallyText() As String
            Get
                Return ResourceManager.GetString("OpensAnApplicationOpensFileExternallyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensClosesPopupSegueEditorText() As String
            Get
                Return ResourceManager.GetString("OpensClosesPopupSegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensLayoutSpecifiedInLayoutsfilenameEG01DefaultlayoutText() As String
            Get
                Return ResourceManager.GetString("OpensLayoutSpecifiedInLayoutsfilenameEG01DefaultlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensPopupSegueEditorText() As String
            Get
                Return ResourceManager.GetString("OpensPopupSegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpensSpecifiedStationUsingItsStationIdNumberText() As String
            Get
                Return ResourceManager.GetString("OpensSpecifiedStationUsingItsStationIdNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PausesPlayerText() As String
            Get
                Return ResourceManager.GetString("PausesPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PausesRecorderThatActivelyRecordingText() As String
            Get
                Return ResourceManager.GetString("PausesRecorderThatActivelyRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PausesSpecifiedMediaItemText() As String
            Get
                Return ResourceManager.GetString("PausesSpecifiedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PerformsNextStepInSegueEditorWorkflowText() As String
            Get
                Return ResourceManager.GetString("PerformsNextStepInSegueEditorWorkflowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayPauseMediaItemInFirstAvailableMediaiteminfoviewOrWindowText() As String
            Get
                Return ResourceManager.GetString("PlayPauseMediaItemInFirstAvailableMediaiteminfoviewOrWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysExtroLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("PlaysExtroLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysHookLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("PlaysHookLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysNextAdvertBreakInAdvertLogText() As String
            Get
                Return ResourceManager.GetString("PlaysNextAdvertBreakInAdvertLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysNextItemFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("PlaysNextItemFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSelectedItemInLogViewText() As String
            Get
                Return ResourceManager.GetString("PlaysSelectedItemInLogViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSpecifiedAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("PlaysSpecifiedAdvertBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSpecifiedItemText() As String
            Get
                Return ResourceManager.GetString("PlaysSpecifiedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSpecifiedItemWaitsUntilReachesEndOrClosedText() As String
            Get
                Return ResourceManager.GetString("PlaysSpecifiedItemWaitsUntilReachesEndOrClosedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSpecifiedItemWaitsUntilReachesExtroOrClosedText() As String
            Get
                Return ResourceManager.GetString("PlaysSpecifiedItemWaitsUntilReachesExtroOrClosedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlaysSpecifiedSplitGroupText() As String
            Get
                Return ResourceManager.GetString("PlaysSpecifiedSplitGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayStopMediaItemInFirstAvailableMediaiteminfoviewOrWindowText() As String
            Get
                Return ResourceManager.GetString("PlayStopMediaItemInFirstAvailableMediaiteminfoviewOrWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PopulatesSuppliedScriptReturnsText() As String
            Get
                Return ResourceManager.GetString("PopulatesSuppliedScriptReturnsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviewsExtroLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("PreviewsExtroLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviewsHookLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("PreviewsHookLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviewsSelectedItemInLogViewText() As String
            Get
                Return ResourceManager.GetString("PreviewsSelectedItemInLogViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PulsesSpecifiedLineForSpecifiedNumberSecondsText() As String
            Get
                Return ResourceManager.GetString("PulsesSpecifiedLineForSpecifiedNumberSecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsFirstNoteSpecifiedTypeFromMediaItemText() As String
            Get
                Return ResourceManager.GetString("ReadsFirstNoteSpecifiedTypeFromMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsPflStateSpecifiedChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsPflStateSpecifiedChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsPflStateSpecifiedMicChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsPflStateSpecifiedMicChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsPflStateSpecifiedMyriadChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsPflStateSpecifiedMyriadChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsStateOverallMicLiveIndicatorText() As String
            Get
                Return ResourceManager.GetString("ReadsStateOverallMicLiveIndicatorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsStateSpecifiedChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsStateSpecifiedChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsStateSpecifiedMicChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsStateSpecifiedMicChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadsStateSpecifiedMyriadChannelFromConsoleText() As String
            Get
                Return ResourceManager.GetString("ReadsStateSpecifiedMyriadChannelFromConsoleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecuesPlayerText() As String
            Get
                Return ResourceManager.GetString("RecuesPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleasesOnAirControlText() As String
            Get
                Return ResourceManager.GetString("ReleasesOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovesAdvertsFromRangeHoursInScheduleText() As String
            Get
                Return ResourceManager.GetString("RemovesAdvertsFromRangeHoursInScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestLogPlaybackToBeSmartTransferredToSpecifiedLocationAsDefinedInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("RequestLogPlaybackToBeSmartTransferredToSpecifiedLocationAsDefinedInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestsOnAirControlText() As String
            Get
                Return ResourceManager.GetString("RequestsOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResumesRecorderThatWasPausedOrWasStartedWithStartmodeWaitforresumeText() As String
            Get
                Return ResourceManager.GetString("ResumesRecorderThatWasPausedOrWasStartedWithStartmodeWaitforresumeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCommaSeparatedListAllInstalledLayoutsText() As String
            Get
                Return ResourceManager.GetString("ReturnsCommaSeparatedListAllInstalledLayoutsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentControlStatusText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentControlStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentDateTimeReadFromSystemClockAdjustedByCustomAmountInSpecifiedFormatText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentDateTimeReadFromSystemClockAdjustedByCustomAmountInSpecifiedFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentDateTimeReadFromSystemClockInSpecifiedFormatText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentDateTimeReadFromSystemClockInSpecifiedFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentDayofweekEGMonday1EtcReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentDayofweekEGMonday1EtcReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentDayofweekEGMondayTuesdayEtcReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentDayofweekEGMondayTuesdayEtcReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentDayReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentDayReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentHourReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentHourReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentMinuteReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentMinuteReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentModeQaeThatResponsibleForPlayingItemsFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentModeQaeThatResponsibleForPlayingItemsFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentMonthReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentMonthReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentSecondReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentSecondReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentStatusAllMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentStatusAllMediaPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentStatusAllMediaRecordersText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentStatusAllMediaRecordersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentStatusQaeThatResponsibleForPlayingItemsFromScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentStatusQaeThatResponsibleForPlayingItemsFromScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcDateTimeReadFromSystemClockAdjustedByCustomAmountInSpecifiedFormatText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcDateTimeReadFromSystemClockAdjustedByCustomAmountInSpecifiedFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcDateTimeReadFromSystemClockInSpecifiedFormatText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcDateTimeReadFromSystemClockInSpecifiedFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcDayofweekEGMonday1EtcReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcDayofweekEGMonday1EtcReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcDayofweekEGMondayTuesdayEtcReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcDayofweekEGMondayTuesdayEtcReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcDayReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcDayReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcHourReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcHourReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcMinuteReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcMinuteReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcMonthReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcMonthReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcSecondReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcSecondReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentUtcYearReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentUtcYearReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsCurrentYearReadFromSystemClockText() As String
            Get
                Return ResourceManager.GetString("ReturnsCurrentYearReadFromSystemClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsDetailedVersionCurrentNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("ReturnsDetailedVersionCurrentNowPlayingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsDetailsCurrentShowText() As String
            Get
                Return ResourceManager.GetString("ReturnsDetailsCurrentShowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsFirstNameUserCurrentlyLoggedInToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ReturnsFirstNameUserCurrentlyLoggedInToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsFullNameUserCurrentlyLoggedInToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ReturnsFullNameUserCurrentlyLoggedInToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsIdActiveStationText() As String
            Get
                Return ResourceManager.GetString("ReturnsIdActiveStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsLastNameUserCurrentlyLoggedInToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ReturnsLastNameUserCurrentlyLoggedInToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsLocationIdForComputerAsListedInLocationsSectionDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ReturnsLocationIdForComputerAsListedInLocationsSectionDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsLocationIdForDeviceThatHasOnairControlForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("ReturnsLocationIdForDeviceThatHasOnairControlForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsLoginnameUserCurrentlyLoggedInToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("ReturnsLoginnameUserCurrentlyLoggedInToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsNameComputerText() As String
            Get
                Return ResourceManager.GetString("ReturnsNameComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsNowPlayingCurrentItemInPlainTextCommaSeparatedText() As String
            Get
                Return ResourceManager.GetString("ReturnsNowPlayingCurrentItemInPlainTextCommaSeparatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsSimplifiedVersionCurrentNowPlayingInformationText() As String
            Get
                Return ResourceManager.GetString("ReturnsSimplifiedVersionCurrentNowPlayingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsStationNameForSpecifiedStationidText() As String
            Get
                Return ResourceManager.GetString("ReturnsStationNameForSpecifiedStationidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsTotalNumberEmptyMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("ReturnsTotalNumberEmptyMediaPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsTotalNumberEmptyMediaRecordersText() As String
            Get
                Return ResourceManager.GetString("ReturnsTotalNumberEmptyMediaRecordersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsTotalNumberMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("ReturnsTotalNumberMediaPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsTotalNumberMediaRecordersText() As String
            Get
                Return ResourceManager.GetString("ReturnsTotalNumberMediaRecordersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsTrueSpecifiedFileExistsFalseDoesntText() As String
            Get
                Return ResourceManager.GetString("ReturnsTrueSpecifiedFileExistsFalseDoesntText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReturnsWindowsNetworkNameDeviceThatHasOnairControlForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("ReturnsWindowsNetworkNameDeviceThatHasOnairControlForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollsLogViewDownByPageText() As String
            Get
                Return ResourceManager.GetString("ScrollsLogViewDownByPageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollsLogViewDownBySingleLineText() As String
            Get
                Return ResourceManager.GetString("ScrollsLogViewDownBySingleLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollsLogViewUpByPageText() As String
            Get
                Return ResourceManager.GetString("ScrollsLogViewUpByPageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScrollsLogViewUpBySingleLineText() As String
            Get
                Return ResourceManager.GetString("ScrollsLogViewUpBySingleLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsMyriadCommandToMyriadPlayoutUsingTcpIpText() As String
            Get
                Return ResourceManager.GetString("SendsMyriadCommandToMyriadPlayoutUsingTcpIpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsPadToMediaPlayerText() As String
            Get
                Return ResourceManager.GetString("SendsPadToMediaPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsStringToNetworkLocationUsingTcpIpText() As String
            Get
                Return ResourceManager.GetString("SendsStringToNetworkLocationUsingTcpIpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsStringToNetworkLocationUsingUdpIpText() As String
            Get
                Return ResourceManager.GetString("SendsStringToNetworkLocationUsingUdpIpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendsSuppliedScriptToAiGptToBeReWrittenText() As String
            Get
                Return ResourceManager.GetString("SendsSuppliedScriptToAiGptToBeReWrittenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsAllItemsInSpecifiedHourToSpecifiedChainTypeText() As String
            Get
                Return ResourceManager.GetString("SetsAllItemsInSpecifiedHourToSpecifiedChainTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsCurrentNowPlayingInformationUsingPlainTextText() As String
            Get
                Return ResourceManager.GetString("SetsCurrentNowPlayingInformationUsingPlainTextText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsCurrentNowPlayingInformationUsingSimplifiedFormatText() As String
            Get
                Return ResourceManager.GetString("SetsCurrentNowPlayingInformationUsingSimplifiedFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsFaderPositionSpecifiedChannelOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsFaderPositionSpecifiedChannelOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsFaderPositionSpecifiedMicPlayerOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsFaderPositionSpecifiedMicPlayerOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsFaderPositionSpecifiedMyriadPlayerOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsFaderPositionSpecifiedMyriadPlayerOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsHookModeText() As String
            Get
                Return ResourceManager.GetString("SetsHookModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsLoopModeText() As String
            Get
                Return ResourceManager.GetString("SetsLoopModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsPflForSpecifiedChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsPflForSpecifiedChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsPflStateForSpecifiedMicChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsPflStateForSpecifiedMicChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsPflStateForSpecifiedMyriadChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsPflStateForSpecifiedMyriadChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsSpecifiedChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsSpecifiedChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsSpecifiedLineText() As String
            Get
                Return ResourceManager.GetString("SetsSpecifiedLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsSpecifiedMicChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsSpecifiedMicChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsSpecifiedMyriadChannelOnOrOffOnlySupportedOnCertainMixerConsolesText() As String
            Get
                Return ResourceManager.GetString("SetsSpecifiedMyriadChannelOnOrOffOnlySupportedOnCertainMixerConsolesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsTitlingInformationForCurrentRecordingText() As String
            Get
                Return ResourceManager.GetString("SetsTitlingInformationForCurrentRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsVolumePlayerText() As String
            Get
                Return ResourceManager.GetString("SetsVolumePlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsWhetherAllPlayersAreDuckedOrNotText() As String
            Get
                Return ResourceManager.GetString("SetsWhetherAllPlayersAreDuckedOrNotText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetsWhichItemInRotatingListShouldBePlayedNextSetThisNumberFrom1ToNumberItemsInListText() As String
            Get
                Return ResourceManager.GetString("SetsWhichItemInRotatingListShouldBePlayedNextSetThisNumberFrom1ToNumberItemsInListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTitleInformationForCurrentRecordingText() As String
            Get
                Return ResourceManager.GetString("SetTitleInformationForCurrentRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsMessageBoxOnScreenText() As String
            Get
                Return ResourceManager.GetString("ShowsMessageBoxOnScreenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsMessageBoxOnScreenWithYesNoChoiceUserClicksNoThenCommandFinishesImmediatelyAnyFurtherCommandLinesAreSkippedText() As String
            Get
                Return ResourceManager.GetString("ShowsMessageBoxOnScreenWithYesNoChoiceUserClicksNoThenCommandFinishesImmediatelyAnyFurtherCommandLinesAreSkippedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftDeletesRestoresSelectedItemInLogViewText() As String
            Get
                Return ResourceManager.GetString("SoftDeletesRestoresSelectedItemInLogViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartGaldeLioEncoderText() As String
            Get
                Return ResourceManager.GetString("StartGaldeLioEncoderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartLogRunningWithOnAirControlText() As String
            Get
                Return ResourceManager.GetString("StartLogRunningWithOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartRecordingThenSetTitleInformationText() As String
            Get
                Return ResourceManager.GetString("StartRecordingThenSetTitleInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsAllConnectedEncodersForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("StartsAllConnectedEncodersForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsFavouritePlayingText() As String
            Get
                Return ResourceManager.GetString("StartsFavouritePlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsNewVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("StartsNewVoiceLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsPlayerPlayingText() As String
            Get
                Return ResourceManager.GetString("StartsPlayerPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsPlayerPlayingWaitsUntilReachesEndOrClosedText() As String
            Get
                Return ResourceManager.GetString("StartsPlayerPlayingWaitsUntilReachesEndOrClosedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsPlayerPlayingWaitsUntilReachesExtroOrClosedText() As String
            Get
                Return ResourceManager.GetString("StartsPlayerPlayingWaitsUntilReachesExtroOrClosedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsRecordingIntoFirstAvailablePersonalMediaIdUsingLoggedInUsersLevelTriggerPreferencesText() As String
            Get
                Return ResourceManager.GetString("StartsRecordingIntoFirstAvailablePersonalMediaIdUsingLoggedInUsersLevelTriggerPreferencesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsRecordingIntoSpecificMediaItemText() As String
            Get
                Return ResourceManager.GetString("StartsRecordingIntoSpecificMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartsSpecifiedEncoderForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("StartsSpecifiedEncoderForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopGaldeLioEncoderText() As String
            Get
                Return ResourceManager.GetString("StopGaldeLioEncoderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopsAllConnectedEncodersForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("StopsAllConnectedEncodersForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopsSpecifiedEncoderForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("StopsSpecifiedEncoderForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SubtractsOneOrMoreNumbersFromInitialNumberText() As String
            Get
                Return ResourceManager.GetString("SubtractsOneOrMoreNumbersFromInitialNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TellAnotherComputerToPlayMediaItemOrCommandText() As String
            Get
                Return ResourceManager.GetString("TellAnotherComputerToPlayMediaItemOrCommandText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TogglesChaintypeLogViewsSelectedItemText() As String
            Get
                Return ResourceManager.GetString("TogglesChaintypeLogViewsSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TogglesCurrentScheduledLogPlaybackModeText() As String
            Get
                Return ResourceManager.GetString("TogglesCurrentScheduledLogPlaybackModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TogglesEndingChainSpecifiedItemFromQaeText() As String
            Get
                Return ResourceManager.GetString("TogglesEndingChainSpecifiedItemFromQaeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TogglesPlayerPlayingPausedText() As String
            Get
                Return ResourceManager.GetString("TogglesPlayerPlayingPausedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TogglesSpecifiedMediaItemPlayingPausedText() As String
            Get
                Return ResourceManager.GetString("TogglesSpecifiedMediaItemPlayingPausedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TriggersSpecifiedCustomNotificationAsConfiguredInMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("TriggersSpecifiedCustomNotificationAsConfiguredInMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TurnOffAnOutputLineOnHardwareCardText() As String
            Get
                Return ResourceManager.GetString("TurnOffAnOutputLineOnHardwareCardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TurnOnAnOutputLineOnHardwareCardText() As String
            Get
                Return ResourceManager.GetString("TurnOnAnOutputLineOnHardwareCardText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnMutesAllPlayersWithOptionalFadeInDurationInMillisecondsText() As String
            Get
                Return ResourceManager.GetString("UnMutesAllPlayersWithOptionalFadeInDurationInMillisecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseAutoScheduleToAddRangeHoursToScheduleText() As String
            Get
                Return ResourceManager.GetString("UseAutoScheduleToAddRangeHoursToScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitsForSpecifiedNumberSecondsText() As String
            Get
                Return ResourceManager.GetString("WaitsForSpecifiedNumberSecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritesFirstNoteSpecifiedTypeToMediaItemText() As String
            Get
                Return ResourceManager.GetString("WritesFirstNoteSpecifiedTypeToMediaItemText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
