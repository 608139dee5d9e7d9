Option Strict On
Option Explicit On


Namespace My.Resources
    
    Partial Public Class GeneralResources
        
        Public Shared ReadOnly Property LoginText() As String
            Get
                Return ResourceManager.GetString("LoginText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogMixdownText() As String
            Get
                Return ResourceManager.GetString("LogMixdownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogNotesText() As String
            Get
                Return ResourceManager.GetString("LogNotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogoutMenuText() As String
            Get
                Return ResourceManager.GetString("LogoutMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogoutText() As String
            Get
                Return ResourceManager.GetString("LogoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LongDescriptionColonText() As String
            Get
                Return ResourceManager.GetString("LongDescriptionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LongitudeColonText() As String
            Get
                Return ResourceManager.GetString("LongitudeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindowOptionsText() As String
            Get
                Return ResourceManager.GetString("MainWindowOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaximumBreakDurationColonText() As String
            Get
                Return ResourceManager.GetString("MaximumBreakDurationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaximumLoggingText() As String
            Get
                Return ResourceManager.GetString("MaximumLoggingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxText() As String
            Get
                Return ResourceManager.GetString("MaxText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeText() As String
            Get
                Return ResourceManager.GetString("MergeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageSendWasCancelled0Text() As String
            Get
                Return ResourceManager.GetString("MessageSendWasCancelled0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageToPostText() As String
            Get
                Return ResourceManager.GetString("MessageToPostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicLiveColonText() As String
            Get
                Return ResourceManager.GetString("MicLiveColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicrosoftEdgeWebView2RuntimeIsRequiredToViewThisContentText() As String
            Get
                Return ResourceManager.GetString("MicrosoftEdgeWebView2RuntimeIsRequiredToViewThisContentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicrosoftWebview2IsRequiredText() As String
            Get
                Return ResourceManager.GetString("MicrosoftWebview2IsRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MillisecondInitialText() As String
            Get
                Return ResourceManager.GetString("MillisecondInitialText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MinimiseToSystemTrayText() As String
            Get
                Return ResourceManager.GetString("MinimiseToSystemTrayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MinText() As String
            Get
                Return ResourceManager.GetString("MinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixcloudOptionsText() As String
            Get
                Return ResourceManager.GetString("MixcloudOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixerConnectionText() As String
            Get
                Return ResourceManager.GetString("MixerConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixerFirmwareVersionColonText() As String
            Get
                Return ResourceManager.GetString("MixerFirmwareVersionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixerSerialNumberColonText() As String
            Get
                Return ResourceManager.GetString("MixerSerialNumberColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixerTypeColonText() As String
            Get
                Return ResourceManager.GetString("MixerTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixerUidColonText() As String
            Get
                Return ResourceManager.GetString("MixerUidColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MixText() As String
            Get
                Return ResourceManager.GetString("MixText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MobileColonValueText() As String
            Get
                Return ResourceManager.GetString("MobileColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ModeColonText() As String
            Get
                Return ResourceManager.GetString("ModeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MonitoringText() As String
            Get
                Return ResourceManager.GetString("MonitoringText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreInformationCanBeFoundOnThe() As String
            Get
                Return ResourceManager.GetString("MoreInformationCanBeFoundOnThe", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreInformationColonText() As String
            Get
                Return ResourceManager.GetString("MoreInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoreInformationText() As String
            Get
                Return ResourceManager.GetString("MoreInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveContainerDownListText() As String
            Get
                Return ResourceManager.GetString("MoveContainerDownListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveContainerUpListText() As String
            Get
                Return ResourceManager.GetString("MoveContainerUpListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveDateText() As String
            Get
                Return ResourceManager.GetString("MoveDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveDownText() As String
            Get
                Return ResourceManager.GetString("MoveDownText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveSchedCountText() As String
            Get
                Return ResourceManager.GetString("MoveSchedCountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveTileDownListText() As String
            Get
                Return ResourceManager.GetString("MoveTileDownListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveTileUpListText() As String
            Get
                Return ResourceManager.GetString("MoveTileUpListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveUpText() As String
            Get
                Return ResourceManager.GetString("MoveUpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingFile0Text() As String
            Get
                Return ResourceManager.GetString("MovingFile0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingFile0ToTemporaryFile1Text() As String
            Get
                Return ResourceManager.GetString("MovingFile0ToTemporaryFile1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MovingFilesText() As String
            Get
                Return ResourceManager.GetString("MovingFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustHaveOneOrMoreWordsParenthesesText() As String
            Get
                Return ResourceManager.GetString("MustHaveOneOrMoreWordsParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustSpecifyProfileText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyProfileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NameColonValueText() As String
            Get
                Return ResourceManager.GetString("NameColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NameText() As String
            Get
                Return ResourceManager.GetString("NameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NationalityText() As String
            Get
                Return ResourceManager.GetString("NationalityText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToRestartApplicationForNewLicenseText() As String
            Get
                Return ResourceManager.GetString("NeedToRestartApplicationForNewLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeverText() As String
            Get
                Return ResourceManager.GetString("NeverText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewCategoryMenuText() As String
            Get
                Return ResourceManager.GetString("NewCategoryMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewPasswordColonText() As String
            Get
                Return ResourceManager.GetString("NewPasswordColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewReleasesUpToColonText() As String
            Get
                Return ResourceManager.GetString("NewReleasesUpToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsColonValueText() As String
            Get
                Return ResourceManager.GetString("NewsColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewText() As String
            Get
                Return ResourceManager.GetString("NewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextCheckColonText() As String
            Get
                Return ResourceManager.GetString("NextCheckColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextColonText() As String
            Get
                Return ResourceManager.GetString("NextColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextcuedText() As String
            Get
                Return ResourceManager.GetString("NextcuedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextItemAltRightText() As String
            Get
                Return ResourceManager.GetString("NextItemAltRightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextPageText() As String
            Get
                Return ResourceManager.GetString("NextPageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextprecuedText() As String
            Get
                Return ResourceManager.GetString("NextprecuedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextText() As String
            Get
                Return ResourceManager.GetString("NextText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoAddressSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoAddressSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoCategoriesText() As String
            Get
                Return ResourceManager.GetString("NoCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoCommmandProcessorText() As String
            Get
                Return ResourceManager.GetString("NoCommmandProcessorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoConnectionStringText() As String
            Get
                Return ResourceManager.GetString("NoConnectionStringText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoConnectionSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoConnectionSuppliedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoControllerText() As String
            Get
                Return ResourceManager.GetString("NoControllerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoCredentials() As String
            Get
                Return ResourceManager.GetString("NoCredentials", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoDatabaseSelectedText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseSelectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoEndpointInformationFoundText() As String
            Get
                Return ResourceManager.GetString("NoEndpointInformationFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoExternalReferenceSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoExternalReferenceSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFileSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoFileSuppliedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoImportableAudioFilesFoundInUploadText() As String
            Get
                Return ResourceManager.GetString("NoImportableAudioFilesFoundInUploadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoLicenseInstalledMinimalFeatureSetOnlyText() As String
            Get
                Return ResourceManager.GetString("NoLicenseInstalledMinimalFeatureSetOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoLicenseInstalledText() As String
            Get
                Return ResourceManager.GetString("NoLicenseInstalledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoLogLocationSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoLogLocationSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoneText() As String
            Get
                Return ResourceManager.GetString("NoneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoNetworkSetsText() As String
            Get
                Return ResourceManager.GetString("NoNetworkSetsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoneWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NoneWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoNewNamesWereAddToListText() As String
            Get
                Return ResourceManager.GetString("NoNewNamesWereAddToListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoParametersSpecifiedErrorText() As String
            Get
                Return ResourceManager.GetString("NoParametersSpecifiedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoParametersText() As String
            Get
                Return ResourceManager.GetString("NoParametersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoParamsObjectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPasswordSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoPasswordSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPortSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoPortSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoProfileSelectedText() As String
            Get
                Return ResourceManager.GetString("NoProfileSelectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoProfileSuppliedContactBRadioForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("NoProfileSuppliedContactBRadioForMoreInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoRestrictionsForFirst0DaysText() As String
            Get
                Return ResourceManager.GetString("NoRestrictionsForFirst0DaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoResultsText() As String
            Get
                Return ResourceManager.GetString("NoResultsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NormalisationText() As String
            Get
                Return ResourceManager.GetString("NormalisationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NormaliseOptionsColonText() As String
            Get
                Return ResourceManager.GetString("NormaliseOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NormaliseTheAudioUsingColonText() As String
            Get
                Return ResourceManager.GetString("NormaliseTheAudioUsingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NormalLoggingText() As String
            Get
                Return ResourceManager.GetString("NormalLoggingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoSqlConnectionInformationText() As String
            Get
                Return ResourceManager.GetString("NoSqlConnectionInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotApplicableInitialsText() As String
            Get
                Return ResourceManager.GetString("NotApplicableInitialsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotApplicableWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotApplicableWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotAuthenticatedLoginToContinueText() As String
            Get
                Return ResourceManager.GetString("NotAuthenticatedLoginToContinueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotAuthenticatedText() As String
            Get
                Return ResourceManager.GetString("NotAuthenticatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotAuthorisedText() As String
            Get
                Return ResourceManager.GetString("NotAuthorisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotAvailableText() As String
            Get
                Return ResourceManager.GetString("NotAvailableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotConnectedText() As String
            Get
                Return ResourceManager.GetString("NotConnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotConnectedToValueText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteColonText() As String
            Get
                Return ResourceManager.GetString("NoteColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotesColonText() As String
            Get
                Return ResourceManager.GetString("NotesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteSocialFilesAreReadFromSocialSubDirectoryDataLocationText() As String
            Get
                Return ResourceManager.GetString("NoteSocialFilesAreReadFromSocialSubDirectoryDataLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotesTabCaption() As String
            Get
                Return ResourceManager.GetString("NotesTabCaption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotesText() As String
            Get
                Return ResourceManager.GetString("NotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotesUpperColonText() As String
            Get
                Return ResourceManager.GetString("NotesUpperColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoText() As String
            Get
                Return ResourceManager.GetString("NoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotificationsText() As String
            Get
                Return ResourceManager.GetString("NotificationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotLoggedInText() As String
            Get
                Return ResourceManager.GetString("NotLoggedInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotOnAirWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotOnAirWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotSetText() As String
            Get
                Return ResourceManager.GetString("NotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotSupportedWithThisConnectionTypeText() As String
            Get
                Return ResourceManager.GetString("NotSupportedWithThisConnectionTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoUsernameSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoUsernameSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingText() As String
            Get
                Return ResourceManager.GetString("NowPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingUpperText() As String
            Get
                Return ResourceManager.GetString("NowPlayingUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowText() As String
            Get
                Return ResourceManager.GetString("NowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberItemsColonText() As String
            Get
                Return ResourceManager.GetString("NumberItemsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberItemsTooltip() As String
            Get
                Return ResourceManager.GetString("NumberItemsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberTimesToAttemptToReadFromOrWriteToDestinationBeforeFailingColonText() As String
            Get
                Return ResourceManager.GetString("NumberTimesToAttemptToReadFromOrWriteToDestinationBeforeFailingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumDataPagesText() As String
            Get
                Return ResourceManager.GetString("NumDataPagesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OccasionallyText() As String
            Get
                Return ResourceManager.GetString("OccasionallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OffText() As String
            Get
                Return ResourceManager.GetString("OffText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OkText() As String
            Get
                Return ResourceManager.GetString("OkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirText() As String
            Get
                Return ResourceManager.GetString("OnAirText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnComputerNameValueText() As String
            Get
                Return ResourceManager.GetString("OnComputerNameValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneDriveCredentialsText() As String
            Get
                Return ResourceManager.GetString("OneDriveCredentialsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneItemText() As String
            Get
                Return ResourceManager.GetString("OneItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlineLocationSearchText() As String
            Get
                Return ResourceManager.GetString("OnlineLocationSearchText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyCheckBetweenText() As String
            Get
                Return ResourceManager.GetString("OnlyCheckBetweenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyDownloadNewOrChangedFilesText() As String
            Get
                Return ResourceManager.GetString("OnlyDownloadNewOrChangedFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyIncludeItemsFromSelectedCategoriesIncludeAtLeastOneAttributeFromTheseGroupsColonText() As String
            Get
                Return ResourceManager.GetString("OnlyIncludeItemsFromSelectedCategoriesIncludeAtLeastOneAttributeFromTheseGroupsColonT" &
                        "ext", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyListEachIndividualOriginalWordASingleTimeItemIsListedMoreThanOnceText() As String
            Get
                Return ResourceManager.GetString("OnlyListEachIndividualOriginalWordASingleTimeItemIsListedMoreThanOnceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyTheFtpOrFtpsProtocolsAreSupportedToConnectToAnFTPServerText() As String
            Get
                Return ResourceManager.GetString("OnlyTheFtpOrFtpsProtocolsAreSupportedToConnectToAnFTPServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnText() As String
            Get
                Return ResourceManager.GetString("OnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenAsyncText() As String
            Get
                Return ResourceManager.GetString("OpenAsyncText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenedValueText() As String
            Get
                Return ResourceManager.GetString("OpenedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenInFullEditModeText() As String
            Get
                Return ResourceManager.GetString("OpenInFullEditModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCartFromFileValueText() As String
            Get
                Return ResourceManager.GetString("OpeningCartFromFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningFileText() As String
            Get
                Return ResourceManager.GetString("OpeningFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningTheAudioFileValueToEditItErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningTheAudioFileValueToEditItErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenInPopOutWindowText() As String
            Get
                Return ResourceManager.GetString("OpenInPopOutWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenText() As String
            Get
                Return ResourceManager.GetString("OpenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenTunnelStatusPageText() As String
            Get
                Return ResourceManager.GetString("OpenTunnelStatusPageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenWebBrowserNavigateTo0Text() As String
            Get
                Return ResourceManager.GetString("OpenWebBrowserNavigateTo0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OperationCancelledText() As String
            Get
                Return ResourceManager.GetString("OperationCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OptionsColonText() As String
            Get
                Return ResourceManager.GetString("OptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OptionsText() As String
            Get
                Return ResourceManager.GetString("OptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OriginalWordsText() As String
            Get
                Return ResourceManager.GetString("OriginalWordsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OrText() As String
            Get
                Return ResourceManager.GetString("OrText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherOptionsColonText() As String
            Get
                Return ResourceManager.GetString("OtherOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherOptionsText() As String
            Get
                Return ResourceManager.GetString("OtherOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherText() As String
            Get
                Return ResourceManager.GetString("OtherText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OtherTypesText() As String
            Get
                Return ResourceManager.GetString("OtherTypesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputFilesColonText() As String
            Get
                Return ResourceManager.GetString("OutputFilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverwriteAbbrText() As String
            Get
                Return ResourceManager.GetString("OverwriteAbbrText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Page1Of10Text() As String
            Get
                Return ResourceManager.GetString("Page1Of10Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PageColonValue() As String
            Get
                Return ResourceManager.GetString("PageColonValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PageOneText() As String
            Get
                Return ResourceManager.GetString("PageOneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PageToPostToColonText() As String
            Get
                Return ResourceManager.GetString("PageToPostToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PassiveModeText() As String
            Get
                Return ResourceManager.GetString("PassiveModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PassText() As String
            Get
                Return ResourceManager.GetString("PassText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasswordColonText() As String
            Get
                Return ResourceManager.GetString("PasswordColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasswordText() As String
            Get
                Return ResourceManager.GetString("PasswordText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteAnImageFromClipboardText() As String
            Get
                Return ResourceManager.GetString("PasteAnImageFromClipboardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteImageText() As String
            Get
                Return ResourceManager.GetString("PasteImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteText() As String
            Get
                Return ResourceManager.GetString("PasteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PathNotFoundText() As String
            Get
                Return ResourceManager.GetString("PathNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PathText() As String
            Get
                Return ResourceManager.GetString("PathText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PathValueCouldNotBeFoundDoYouWantToBeCreatedForYouPromptText() As String
            Get
                Return ResourceManager.GetString("PathValueCouldNotBeFoundDoYouWantToBeCreatedForYouPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PausedText() As String
            Get
                Return ResourceManager.GetString("PausedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PausePendingText() As String
            Get
                Return ResourceManager.GetString("PausePendingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PauseText() As String
            Get
                Return ResourceManager.GetString("PauseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PendingWithBracketsText() As String
            Get
                Return ResourceManager.GetString("PendingWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PercentageOfTheItemsInThisCategoryText() As String
            Get
                Return ResourceManager.GetString("PercentageOfTheItemsInThisCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PercentSymbolText() As String
            Get
                Return ResourceManager.GetString("PercentSymbolText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PinOtpWithBracketsText() As String
            Get
                Return ResourceManager.GetString("PinOtpWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseClickHereToInstallWebView2Text() As String
            Get
                Return ResourceManager.GetString("PleaseClickHereToInstallWebView2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseContactYourSystemAdministratorOrGaldeLioForMoreInformationText() As String
            Get
                Return ResourceManager.GetString("PleaseContactYourSystemAdministratorOrGaldeLioForMoreInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseEnterADescriptionForThisConnectionText() As String
            Get
                Return ResourceManager.GetString("PleaseEnterADescriptionForThisConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseWaitEllipsisText() As String
            Get
                Return ResourceManager.GetString("PleaseWaitEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlusCopyrightText() As String
            Get
                Return ResourceManager.GetString("PlusCopyrightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlusNotesText() As String
            Get
                Return ResourceManager.GetString("PlusNotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlusOtherInfoText() As String
            Get
                Return ResourceManager.GetString("PlusOtherInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PortColonText() As String
            Get
                Return ResourceManager.GetString("PortColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PortText() As String
            Get
                Return ResourceManager.GetString("PortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PositionText() As String
            Get
                Return ResourceManager.GetString("PositionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PostcodeText() As String
            Get
                Return ResourceManager.GetString("PostcodeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PostMessageToText() As String
            Get
                Return ResourceManager.GetString("PostMessageToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PostToBlueskyText() As String
            Get
                Return ResourceManager.GetString("PostToBlueskyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PostToFacebookText() As String
            Get
                Return ResourceManager.GetString("PostToFacebookText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreferencesText() As String
            Get
                Return ResourceManager.GetString("PreferencesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrefixColonText() As String
            Get
                Return ResourceManager.GetString("PrefixColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PresenterNotesColonText() As String
            Get
                Return ResourceManager.GetString("PresenterNotesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PresentersColonText() As String
            Get
                Return ResourceManager.GetString("PresentersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PresentersText() As String
            Get
                Return ResourceManager.GetString("PresentersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PresetColonText() As String
            Get
                Return ResourceManager.GetString("PresetColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PresetsColonText() As String
            Get
                Return ResourceManager.GetString("PresetsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PressAnyKeyEllipsisText() As String
            Get
                Return ResourceManager.GetString("PressAnyKeyEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PressAnyKeyToFinishText() As String
            Get
                Return ResourceManager.GetString("PressAnyKeyToFinishText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewColonText() As String
            Get
                Return ResourceManager.GetString("PreviewColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewItemCtrlEnterText() As String
            Get
                Return ResourceManager.GetString("PreviewItemCtrlEnterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewTabCaptionText() As String
            Get
                Return ResourceManager.GetString("PreviewTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewText() As String
            Get
                Return ResourceManager.GetString("PreviewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousColonText() As String
            Get
                Return ResourceManager.GetString("PreviousColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousItemAltLeftText() As String
            Get
                Return ResourceManager.GetString("PreviousItemAltLeftText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousPageText() As String
            Get
                Return ResourceManager.GetString("PreviousPageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviousText() As String
            Get
                Return ResourceManager.GetString("PreviousText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrevText() As String
            Get
                Return ResourceManager.GetString("PrevText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrintText() As String
            Get
                Return ResourceManager.GetString("PrintText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProblemStartingHTTPListenerError1Text() As String
            Get
                Return ResourceManager.GetString("ProblemStartingHTTPListenerError1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProblemStartingHTTPListenerError2Text() As String
            Get
                Return ResourceManager.GetString("ProblemStartingHTTPListenerError2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProblemStartingHTTPListenerError4Text() As String
            Get
                Return ResourceManager.GetString("ProblemStartingHTTPListenerError4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessClosed01ExitCodeColon2Text() As String
            Get
                Return ResourceManager.GetString("ProcessClosed01ExitCodeColon2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProductNameText() As String
            Get
                Return ResourceManager.GetString("ProductNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProductVersionText() As String
            Get
                Return ResourceManager.GetString("ProductVersionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProfileColonText() As String
            Get
                Return ResourceManager.GetString("ProfileColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProfileNameText() As String
            Get
                Return ResourceManager.GetString("ProfileNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProfileValueNotFoundContactBRForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("ProfileValueNotFoundContactBRForMoreInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProgressText() As String
            Get
                Return ResourceManager.GetString("ProgressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PropertiesText() As String
            Get
                Return ResourceManager.GetString("PropertiesText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
