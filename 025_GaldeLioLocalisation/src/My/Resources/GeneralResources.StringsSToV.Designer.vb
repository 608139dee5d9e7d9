Option Strict On
Option Explicit On

Namespace My.Resources
    
    Partial Public Class GeneralResources
        
        Public Shared ReadOnly Property SlotsText() As String
            Get
                Return ResourceManager.GetString("SlotsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SMTPServerRequiresLoginText() As String
            Get
                Return ResourceManager.GetString("SMTPServerRequiresLoginText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftDeletedText() As String
            Get
                Return ResourceManager.GetString("SoftDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftwareText() As String
            Get
                Return ResourceManager.GetString("SoftwareText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SomeOfTheCommandsYouMayNeedToRunElevatedAreListedBelowText() As String
            Get
                Return ResourceManager.GetString("SomeOfTheCommandsYouMayNeedToRunElevatedAreListedBelowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SometimesText() As String
            Get
                Return ResourceManager.GetString("SometimesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SortingGroupingText() As String
            Get
                Return ResourceManager.GetString("SortingGroupingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SortVirtualCategoryInMostRestedOrderText() As String
            Get
                Return ResourceManager.GetString("SortVirtualCategoryInMostRestedOrderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceColonText() As String
            Get
                Return ResourceManager.GetString("SourceColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceDestinationText() As String
            Get
                Return ResourceManager.GetString("SourceDestinationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceFileColonText() As String
            Get
                Return ResourceManager.GetString("SourceFileColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceFolderColonText() As String
            Get
                Return ResourceManager.GetString("SourceFolderColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceItemEmptyText() As String
            Get
                Return ResourceManager.GetString("SourceItemEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceItemNotFoundText() As String
            Get
                Return ResourceManager.GetString("SourceItemNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceLocationColonText() As String
            Get
                Return ResourceManager.GetString("SourceLocationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceText() As String
            Get
                Return ResourceManager.GetString("SourceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceTypeColonText() As String
            Get
                Return ResourceManager.GetString("SourceTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpaceCurlyBracesText() As String
            Get
                Return ResourceManager.GetString("SpaceCurlyBracesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpaceOnValueText() As String
            Get
                Return ResourceManager.GetString("SpaceOnValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpeakerBoostColonText() As String
            Get
                Return ResourceManager.GetString("SpeakerBoostColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlNotificationFailedToRequestChanges012Text() As String
            Get
                Return ResourceManager.GetString("SqlNotificationFailedToRequestChanges012Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlNotificationOpeningConnectionToDatabaseFailed0Text() As String
            Get
                Return ResourceManager.GetString("SqlNotificationOpeningConnectionToDatabaseFailed0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SSLPolicyErrorCheckingLocationValueErrorText() As String
            Get
                Return ResourceManager.GetString("SSLPolicyErrorCheckingLocationValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StagingDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("StagingDirectoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardFeaturesAvailableText() As String
            Get
                Return ResourceManager.GetString("StandardFeaturesAvailableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardText() As String
            Get
                Return ResourceManager.GetString("StandardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartAndEndTimeAreInvalidText() As String
            Get
                Return ResourceManager.GetString("StartAndEndTimeAreInvalidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartColonText() As String
            Get
                Return ResourceManager.GetString("StartColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartedColon01Text() As String
            Get
                Return ResourceManager.GetString("StartedColon01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartedText() As String
            Get
                Return ResourceManager.GetString("StartedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartIDColonText() As String
            Get
                Return ResourceManager.GetString("StartIDColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Starting0Text() As String
            Get
                Return ResourceManager.GetString("Starting0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingAnywhereTunnelProcessColonText() As String
            Get
                Return ResourceManager.GetString("StartingAnywhereTunnelProcessColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingColon01Text() As String
            Get
                Return ResourceManager.GetString("StartingColon01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingText() As String
            Get
                Return ResourceManager.GetString("StartingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingTheHTTPListenerErrorText() As String
            Get
                Return ResourceManager.GetString("StartingTheHTTPListenerErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingUpText() As String
            Get
                Return ResourceManager.GetString("StartingUpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartMinimisedText() As String
            Get
                Return ResourceManager.GetString("StartMinimisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartNewItemText() As String
            Get
                Return ResourceManager.GetString("StartNewItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartPendingText() As String
            Get
                Return ResourceManager.GetString("StartPendingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("StartRecordingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartText() As String
            Get
                Return ResourceManager.GetString("StartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartTimeCannotBeAfterEndTimeText() As String
            Get
                Return ResourceManager.GetString("StartTimeCannotBeAfterEndTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationColonText() As String
            Get
                Return ResourceManager.GetString("StationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNameColonText() As String
            Get
                Return ResourceManager.GetString("StationNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNameText() As String
            Get
                Return ResourceManager.GetString("StationNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationText() As String
            Get
                Return ResourceManager.GetString("StationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StatusColonText() As String
            Get
                Return ResourceManager.GetString("StatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StatusText() As String
            Get
                Return ResourceManager.GetString("StatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StatusUpperCaseText() As String
            Get
                Return ResourceManager.GetString("StatusUpperCaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopImportingTooltip() As String
            Get
                Return ResourceManager.GetString("StopImportingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StoppedText() As String
            Get
                Return ResourceManager.GetString("StoppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopPendingText() As String
            Get
                Return ResourceManager.GetString("StopPendingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StoppingEllipsisText() As String
            Get
                Return ResourceManager.GetString("StoppingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StoppingText() As String
            Get
                Return ResourceManager.GetString("StoppingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopText() As String
            Get
                Return ResourceManager.GetString("StopText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StreamURLText() As String
            Get
                Return ResourceManager.GetString("StreamURLText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StripNonNumericCharsEGABC12345Becomes12345Text() As String
            Get
                Return ResourceManager.GetString("StripNonNumericCharsEGABC12345Becomes12345Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StyleExaggerationColonText() As String
            Get
                Return ResourceManager.GetString("StyleExaggerationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SucceededText() As String
            Get
                Return ResourceManager.GetString("SucceededText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessText() As String
            Get
                Return ResourceManager.GetString("SuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuffixColonText() As String
            Get
                Return ResourceManager.GetString("SuffixColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SummaryText() As String
            Get
                Return ResourceManager.GetString("SummaryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SupportedFileFormatsText() As String
            Get
                Return ResourceManager.GetString("SupportedFileFormatsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SupportExpiryInformationColonText() As String
            Get
                Return ResourceManager.GetString("SupportExpiryInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwapLightThemeBackgroundTextColoursTooltip() As String
            Get
                Return ResourceManager.GetString("SwapLightThemeBackgroundTextColoursTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwitchToDashboardViewText() As String
            Get
                Return ResourceManager.GetString("SwitchToDashboardViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwitchToEditViewText() As String
            Get
                Return ResourceManager.GetString("SwitchToEditViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwitchToListViewText() As String
            Get
                Return ResourceManager.GetString("SwitchToListViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Tags1To5WithBracketsColonText() As String
            Get
                Return ResourceManager.GetString("Tags1To5WithBracketsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TailItemQuestionText() As String
            Get
                Return ResourceManager.GetString("TailItemQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TargetTimeColonText() As String
            Get
                Return ResourceManager.GetString("TargetTimeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TechnicalSupportMenuText() As String
            Get
                Return ResourceManager.GetString("TechnicalSupportMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Tel1ColonValueText() As String
            Get
                Return ResourceManager.GetString("Tel1ColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Tel2ColonValueText() As String
            Get
                Return ResourceManager.GetString("Tel2ColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestConnectionText() As String
            Get
                Return ResourceManager.GetString("TestConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestMessageWasNotSentText() As String
            Get
                Return ResourceManager.GetString("TestMessageWasNotSentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestText() As String
            Get
                Return ResourceManager.GetString("TestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextColonText() As String
            Get
                Return ResourceManager.GetString("TextColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextEncodingMethodColonText() As String
            Get
                Return ResourceManager.GetString("TextEncodingMethodColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheFileHasNoXMLRootElementErrorText() As String
            Get
                Return ResourceManager.GetString("TheFileHasNoXMLRootElementErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheItemFolderPathWasNotFound() As String
            Get
                Return ResourceManager.GetString("TheItemFolderPathWasNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThePathIsNotAValidFolderText() As String
            Get
                Return ResourceManager.GetString("ThePathIsNotAValidFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoWorksheetsInThisFileSoNothingCanBeImportedText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoWorksheetsInThisFileSoNothingCanBeImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheServerIsUnreachableText() As String
            Get
                Return ResourceManager.GetString("TheServerIsUnreachableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheXMLFileWasNotLoadedErrorText() As String
            Get
                Return ResourceManager.GetString("TheXMLFileWasNotLoadedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisItemOutsideItsAllowedDateRangeText() As String
            Get
                Return ResourceManager.GetString("ThisItemOutsideItsAllowedDateRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisItemWasNotFoundTooltip() As String
            Get
                Return ResourceManager.GetString("ThisItemWasNotFoundTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisProductWillRunWithNoRestrictionsForFirst4DaysWillThenRunForUpTo30MinutesAtTimeForRemainderYourEvaluationText() As String
            Get
                Return ResourceManager.GetString("ThisProductWillRunWithNoRestrictionsForFirst4DaysWillThenRunForUpTo30MinutesAtTimeF" & _
                        "orRemainderYourEvaluationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWillImportAllAvailableInfoFromRcsSelectorText() As String
            Get
                Return ResourceManager.GetString("ThisWillImportAllAvailableInfoFromRcsSelectorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWillImportFromMusic1Text() As String
            Get
                Return ResourceManager.GetString("ThisWillImportFromMusic1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWillImportFromIxdeLinText() As String
            Get
                Return ResourceManager.GetString("ThisWillImportFromIxdeLinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWindowWillCloseIn0300Text() As String
            Get
                Return ResourceManager.GetString("ThisWindowWillCloseIn0300Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWindowWillCloseInTimespanText() As String
            Get
                Return ResourceManager.GetString("ThisWindowWillCloseInTimespanText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TidyingUpText() As String
            Get
                Return ResourceManager.GetString("TidyingUpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeoutCouldNotGetWriteAccessToDatabaseText() As String
            Get
                Return ResourceManager.GetString("TimeoutCouldNotGetWriteAccessToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeZoneColonText() As String
            Get
                Return ResourceManager.GetString("TimeZoneColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TlsSslExplicitEncryptionText() As String
            Get
                Return ResourceManager.GetString("TlsSslExplicitEncryptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToCapitalisedColonText() As String
            Get
                Return ResourceManager.GetString("ToCapitalisedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToColonText() As String
            Get
                Return ResourceManager.GetString("ToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToolsHeaderText() As String
            Get
                Return ResourceManager.GetString("ToolsHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToolsMenuText() As String
            Get
                Return ResourceManager.GetString("ToolsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalColonText() As String
            Get
                Return ResourceManager.GetString("TotalColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalDurationColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalNumberOfItemsValueText() As String
            Get
                Return ResourceManager.GetString("TotalNumberOfItemsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalsColonText() As String
            Get
                Return ResourceManager.GetString("TotalsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TotalText() As String
            Get
                Return ResourceManager.GetString("TotalText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToText() As String
            Get
                Return ResourceManager.GetString("ToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToWithLeadingSpaceText() As String
            Get
                Return ResourceManager.GetString("ToWithLeadingSpaceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToWithSpacesText() As String
            Get
                Return ResourceManager.GetString("ToWithSpacesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TracksColonText() As String
            Get
                Return ResourceManager.GetString("TracksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TrackText() As String
            Get
                Return ResourceManager.GetString("TrackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TransportFileWithBracketsText() As String
            Get
                Return ResourceManager.GetString("TransportFileWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TravelInformationText() As String
            Get
                Return ResourceManager.GetString("TravelInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TryingToCreateFolder0Text() As String
            Get
                Return ResourceManager.GetString("TryingToCreateFolder0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TurningChannelOnOffText() As String
            Get
                Return ResourceManager.GetString("TurningChannelOnOffText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TurningChannelPflOnOffText() As String
            Get
                Return ResourceManager.GetString("TurningChannelPflOnOffText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Type0NotFoundText() As String
            Get
                Return ResourceManager.GetString("Type0NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TypeColonText() As String
            Get
                Return ResourceManager.GetString("TypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TypeText() As String
            Get
                Return ResourceManager.GetString("TypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnauthorisedText() As String
            Get
                Return ResourceManager.GetString("UnauthorisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownErrorText() As String
            Get
                Return ResourceManager.GetString("UnknownErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownParenthesesText() As String
            Get
                Return ResourceManager.GetString("UnknownParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownSetTypeText() As String
            Get
                Return ResourceManager.GetString("UnknownSetTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownText() As String
            Get
                Return ResourceManager.GetString("UnknownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownTypeText() As String
            Get
                Return ResourceManager.GetString("UnknownTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnlicensedApplicationText() As String
            Get
                Return ResourceManager.GetString("UnlicensedApplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnselectAllText() As String
            Get
                Return ResourceManager.GetString("UnselectAllText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UntitledCategoryText() As String
            Get
                Return ResourceManager.GetString("UntitledCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UntitledItemWithBracketsText() As String
            Get
                Return ResourceManager.GetString("UntitledItemWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAvailableText() As String
            Get
                Return ResourceManager.GetString("UpdateAvailableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckDailyHeaderText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckDailyHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckDailyText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckDailyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckDisplayWhichUpdatesText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckDisplayWhichUpdatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckHowOftenText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckHowOftenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckIncludeAlphasText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckIncludeAlphasText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckIncludeBetasText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckIncludeBetasText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckManualHeaderText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckManualHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckManualText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckManualText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckOnStartupHeaderText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckOnStartupHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckOnStartupText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckOnStartupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckWeeklyHeaderText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckWeeklyHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCheckWeeklyText() As String
            Get
                Return ResourceManager.GetString("UpdateCheckWeeklyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCompleteText() As String
            Get
                Return ResourceManager.GetString("UpdateCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatedValueItemsText() As String
            Get
                Return ResourceManager.GetString("UpdatedValueItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateFailedValueErrorText() As String
            Get
                Return ResourceManager.GetString("UpdateFailedValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateNowPlayingInformation0Text() As String
            Get
                Return ResourceManager.GetString("UpdateNowPlayingInformation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateOptionsColonText() As String
            Get
                Return ResourceManager.GetString("UpdateOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatesTabCaptionText() As String
            Get
                Return ResourceManager.GetString("UpdatesTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateText() As String
            Get
                Return ResourceManager.GetString("UpdateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingText() As String
            Get
                Return ResourceManager.GetString("UpdatingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingTooltip() As String
            Get
                Return ResourceManager.GetString("UpdatingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadFailedText() As String
            Get
                Return ResourceManager.GetString("UploadFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadFileFailedErrorHexCodeText() As String
            Get
                Return ResourceManager.GetString("UploadFileFailedErrorHexCodeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadingFileValueText() As String
            Get
                Return ResourceManager.GetString("UploadingFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadOfFileFailedHresultErrorText() As String
            Get
                Return ResourceManager.GetString("UploadOfFileFailedHresultErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadOfFileValueFailedText() As String
            Get
                Return ResourceManager.GetString("UploadOfFileValueFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadText() As String
            Get
                Return ResourceManager.GetString("UploadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpText() As String
            Get
                Return ResourceManager.GetString("UpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlColonText() As String
            Get
                Return ResourceManager.GetString("UrlColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlInvalidText() As String
            Get
                Return ResourceManager.GetString("UrlInvalidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property URLPathColonText() As String
            Get
                Return ResourceManager.GetString("URLPathColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlShouldNotStartWithHttpPrefixText() As String
            Get
                Return ResourceManager.GetString("UrlShouldNotStartWithHttpPrefixText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UrlShouldNotStartWithHttpsPrefixText() As String
            Get
                Return ResourceManager.GetString("UrlShouldNotStartWithHttpsPrefixText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseAProxyServerColonText() As String
            Get
                Return ResourceManager.GetString("UseAProxyServerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseCustomisedColoursInLightThemeTooltip() As String
            Get
                Return ResourceManager.GetString("UseCustomisedColoursInLightThemeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsedByText() As String
            Get
                Return ResourceManager.GetString("UsedByText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseDefaultParenthesesText() As String
            Get
                Return ResourceManager.GetString("UseDefaultParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseFTPPassiveModeText() As String
            Get
                Return ResourceManager.GetString("UseFTPPassiveModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseGmtUtcForMusicLogFilenamesText() As String
            Get
                Return ResourceManager.GetString("UseGmtUtcForMusicLogFilenamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseGoalsWithBracketsText() As String
            Get
                Return ResourceManager.GetString("UseGoalsWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsePassiveModeText() As String
            Get
                Return ResourceManager.GetString("UsePassiveModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserAuthenticationColonText() As String
            Get
                Return ResourceManager.GetString("UserAuthenticationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserCancelledText() As String
            Get
                Return ResourceManager.GetString("UserCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditUsersText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditUsersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserFullNameColonText() As String
            Get
                Return ResourceManager.GetString("UserFullNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserHistoryMenuText() As String
            Get
                Return ResourceManager.GetString("UserHistoryMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserLoginNameColonText() As String
            Get
                Return ResourceManager.GetString("UserLoginNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserManagementMenuText() As String
            Get
                Return ResourceManager.GetString("UserManagementMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsernameColonText() As String
            Get
                Return ResourceManager.GetString("UsernameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsernameText() As String
            Get
                Return ResourceManager.GetString("UsernameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNotAuthenticatedText() As String
            Get
                Return ResourceManager.GetString("UserNotAuthenticatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserSecuritySettingsMenuText() As String
            Get
                Return ResourceManager.GetString("UserSecuritySettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserSummaryMenuText() As String
            Get
                Return ResourceManager.GetString("UserSummaryMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserText() As String
            Get
                Return ResourceManager.GetString("UserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseSSLText() As String
            Get
                Return ResourceManager.GetString("UseSSLText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidateConnectionStringToolTipText() As String
            Get
                Return ResourceManager.GetString("ValidateConnectionStringToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidatingCertificateEllipsisText() As String
            Get
                Return ResourceManager.GetString("ValidatingCertificateEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidatingDataLocationColonText() As String
            Get
                Return ResourceManager.GetString("ValidatingDataLocationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidatingResCertificatesText() As String
            Get
                Return ResourceManager.GetString("ValidatingResCertificatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value012AttemptFailedTo56ColonText() As String
            Get
                Return ResourceManager.GetString("Value012AttemptFailedTo56ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value012NotFoundText() As String
            Get
                Return ResourceManager.GetString("Value012NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value01To2DaysEitherSideText() As String
            Get
                Return ResourceManager.GetString("Value01To2DaysEitherSideText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value0CannotBeConvertedText() As String
            Get
                Return ResourceManager.GetString("Value0CannotBeConvertedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value0CannotBeConvertedToAnEndingTypeText() As String
            Get
                Return ResourceManager.GetString("Value0CannotBeConvertedToAnEndingTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value0CannotBeConvertedToDateText() As String
            Get
                Return ResourceManager.GetString("Value0CannotBeConvertedToDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value0CannotBeConvertedToTimeText() As String
            Get
                Return ResourceManager.GetString("Value0CannotBeConvertedToTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value0ImageFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("Value0ImageFileNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Value1DayEitherSideText() As String
            Get
                Return ResourceManager.GetString("Value1DayEitherSideText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueAlreadyInComputersListText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInComputersListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueAlreadyInListText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueCannotBeOpenedBecauseDoesNotHaveValidFeaturesCodeText() As String
            Get
                Return ResourceManager.GetString("ValueCannotBeOpenedBecauseDoesNotHaveValidFeaturesCodeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueCharactersLeftText() As String
            Get
                Return ResourceManager.GetString("ValueCharactersLeftText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueCommercialBreakText() As String
            Get
                Return ResourceManager.GetString("ValueCommercialBreakText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueConnectedText() As String
            Get
                Return ResourceManager.GetString("ValueConnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueCurrentState1AddressColon2Text() As String
            Get
                Return ResourceManager.GetString("ValueCurrentState1AddressColon2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueDisconnectedText() As String
            Get
                Return ResourceManager.GetString("ValueDisconnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueErrorsText() As String
            Get
                Return ResourceManager.GetString("ValueErrorsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueExpectedText() As String
            Get
                Return ResourceManager.GetString("ValueExpectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueFailedRetryAttemptsInEllipsisText() As String
            Get
                Return ResourceManager.GetString("ValueFailedRetryAttemptsInEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueIsStoppedText() As String
            Get
                Return ResourceManager.GetString("ValueIsStoppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueItemsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueLicenseDetailsText() As String
            Get
                Return ResourceManager.GetString("ValueLicenseDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueListText() As String
            Get
                Return ResourceManager.GetString("ValueListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueNamesText() As String
            Get
                Return ResourceManager.GetString("ValueNamesText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
