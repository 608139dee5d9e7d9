Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Public Class GeneralResources
        
        Public Shared ReadOnly Property ExportToWhichFileQuestionText() As String
            Get
                Return ResourceManager.GetString("ExportToWhichFileQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExternalRefColonText() As String
            Get
                Return ResourceManager.GetString("ExternalRefColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExtRefText() As String
            Get
                Return ResourceManager.GetString("ExtRefText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FacebookSettingsColonText() As String
            Get
                Return ResourceManager.GetString("FacebookSettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FaderText() As String
            Get
                Return ResourceManager.GetString("FaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedCodeMessageText() As String
            Get
                Return ResourceManager.GetString("FailedCodeMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedColonText() As String
            Get
                Return ResourceManager.GetString("FailedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedExclText() As String
            Get
                Return ResourceManager.GetString("FailedExclText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedText() As String
            Get
                Return ResourceManager.GetString("FailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToAttachTo012Text() As String
            Get
                Return ResourceManager.GetString("FailedToAttachTo012Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToAuthenticateWithBlueskyCheckYourCredentialsTryAgainText() As String
            Get
                Return ResourceManager.GetString("FailedToAuthenticateWithBlueskyCheckYourCredentialsTryAgainText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToCheckCreateFolder0Text() As String
            Get
                Return ResourceManager.GetString("FailedToCheckCreateFolder0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToCloseColon012Text() As String
            Get
                Return ResourceManager.GetString("FailedToCloseColon012Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToConnectText() As String
            Get
                Return ResourceManager.GetString("FailedToConnectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToCopy0To1Text() As String
            Get
                Return ResourceManager.GetString("FailedToCopy0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToCreateDirectoryValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateDirectoryValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToCreateUploadDirectoryText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateUploadDirectoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToImportAudioFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToImportAudioFileValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToInitialiseValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToInitialiseValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToListenOnPortText() As String
            Get
                Return ResourceManager.GetString("FailedToListenOnPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToLoadProfileText() As String
            Get
                Return ResourceManager.GetString("FailedToLoadProfileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToMove0To1Text() As String
            Get
                Return ResourceManager.GetString("FailedToMove0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToStart012Text() As String
            Get
                Return ResourceManager.GetString("FailedToStart012Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToStartEncoder0ExMessageText() As String
            Get
                Return ResourceManager.GetString("FailedToStartEncoder0ExMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToStartText() As String
            Get
                Return ResourceManager.GetString("FailedToStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedValueText() As String
            Get
                Return ResourceManager.GetString("FailedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("FailedWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailTextUpper() As String
            Get
                Return ResourceManager.GetString("FailTextUpper", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FaultedUpperText() As String
            Get
                Return ResourceManager.GetString("FaultedUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FaxColonValueText() As String
            Get
                Return ResourceManager.GetString("FaxColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FeedbackSettingsText() As String
            Get
                Return ResourceManager.GetString("FeedbackSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileCannotBeFoundText() As String
            Get
                Return ResourceManager.GetString("FileCannotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDetailsText() As String
            Get
                Return ResourceManager.GetString("FileDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileMenuText() As String
            Get
                Return ResourceManager.GetString("FileMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenameCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("FilenameCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileNameColonText() As String
            Get
                Return ResourceManager.GetString("FileNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenameOptionsColonText() As String
            Get
                Return ResourceManager.GetString("FilenameOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenamePrefixColonText() As String
            Get
                Return ResourceManager.GetString("FilenamePrefixColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenameText() As String
            Get
                Return ResourceManager.GetString("FilenameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileNotFound0Text() As String
            Get
                Return ResourceManager.GetString("FileNotFound0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileNotFoundText() As String
            Get
                Return ResourceManager.GetString("FileNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileNotFoundWithBracketsText() As String
            Get
                Return ResourceManager.GetString("FileNotFoundWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilesystemitemItemNotMetadataText() As String
            Get
                Return ResourceManager.GetString("FilesystemitemItemNotMetadataText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileText() As String
            Get
                Return ResourceManager.GetString("FileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FiletohashMustBeValidPathText() As String
            Get
                Return ResourceManager.GetString("FiletohashMustBeValidPathText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTypeText() As String
            Get
                Return ResourceManager.GetString("FileTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileValueCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("FileValueCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileValueExceedsMaximumLengthOfValueText() As String
            Get
                Return ResourceManager.GetString("FileValueExceedsMaximumLengthOfValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileWithThisNameAlreadyExistsErrorText() As String
            Get
                Return ResourceManager.GetString("FileWithThisNameAlreadyExistsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilterResultsText() As String
            Get
                Return ResourceManager.GetString("FilterResultsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FinalisingText() As String
            Get
                Return ResourceManager.GetString("FinalisingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindColonText() As String
            Get
                Return ResourceManager.GetString("FindColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindLocationColonText() As String
            Get
                Return ResourceManager.GetString("FindLocationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindLocationTooltip() As String
            Get
                Return ResourceManager.GetString("FindLocationTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindText() As String
            Get
                Return ResourceManager.GetString("FindText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FinishedText() As String
            Get
                Return ResourceManager.GetString("FinishedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FinishRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("FinishRecordingTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FinishText() As String
            Get
                Return ResourceManager.GetString("FinishText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FlashText() As String
            Get
                Return ResourceManager.GetString("FlashText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FlushingAnyPendingMessagesToMessagingProviderText() As String
            Get
                Return ResourceManager.GetString("FlushingAnyPendingMessagesToMessagingProviderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FolderColonText() As String
            Get
                Return ResourceManager.GetString("FolderColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FontColonText() As String
            Get
                Return ResourceManager.GetString("FontColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FontSizeColonText() As String
            Get
                Return ResourceManager.GetString("FontSizeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForcedTextUpper() As String
            Get
                Return ResourceManager.GetString("ForcedTextUpper", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatColonText() As String
            Get
                Return ResourceManager.GetString("FormatColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatCreatorPreviewerText() As String
            Get
                Return ResourceManager.GetString("FormatCreatorPreviewerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FoundText() As String
            Get
                Return ResourceManager.GetString("FoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FoundValueFilesText() As String
            Get
                Return ResourceManager.GetString("FoundValueFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FrequentlyText() As String
            Get
                Return ResourceManager.GetString("FrequentlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FromColonText() As String
            Get
                Return ResourceManager.GetString("FromColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPOptionsColonText() As String
            Get
                Return ResourceManager.GetString("FTPOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPPortColonText() As String
            Get
                Return ResourceManager.GetString("FTPPortColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPServerColonText() As String
            Get
                Return ResourceManager.GetString("FTPServerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPServerPathCannotContainPortNumberText() As String
            Get
                Return ResourceManager.GetString("FTPServerPathCannotContainPortNumberText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FullLoggingText() As String
            Get
                Return ResourceManager.GetString("FullLoggingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FullMenuText() As String
            Get
                Return ResourceManager.GetString("FullMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FullNameText() As String
            Get
                Return ResourceManager.GetString("FullNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FullURLColonText() As String
            Get
                Return ResourceManager.GetString("FullURLColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralErrorAccessingFile0Text() As String
            Get
                Return ResourceManager.GetString("GeneralErrorAccessingFile0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralExceptionConnectingTo01Text() As String
            Get
                Return ResourceManager.GetString("GeneralExceptionConnectingTo01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralExceptionWhileConnectedTo01Text() As String
            Get
                Return ResourceManager.GetString("GeneralExceptionWhileConnectedTo01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralExceptionWhileReadingStreamForConnectionTo01Text() As String
            Get
                Return ResourceManager.GetString("GeneralExceptionWhileReadingStreamForConnectionTo01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralSearchOptionsText() As String
            Get
                Return ResourceManager.GetString("GeneralSearchOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralSettingsHeaderText() As String
            Get
                Return ResourceManager.GetString("GeneralSettingsHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralTabCaptionText() As String
            Get
                Return ResourceManager.GetString("GeneralTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenreRequiredText() As String
            Get
                Return ResourceManager.GetString("GenreRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenresColonText() As String
            Get
                Return ResourceManager.GetString("GenresColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenresText() As String
            Get
                Return ResourceManager.GetString("GenresText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GenreText() As String
            Get
                Return ResourceManager.GetString("GenreText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GetHelpMoreInformationAboutVirtualCategoriesText() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutVirtualCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GetInformationAboutSupportedLogFileFormatsText() As String
            Get
                Return ResourceManager.GetString("GetInformationAboutSupportedLogFileFormatsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingListRecentEventsFromEncoderText() As String
            Get
                Return ResourceManager.GetString("GettingListRecentEventsFromEncoderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingRegisteringLocationIdEllipsisText() As String
            Get
                Return ResourceManager.GetString("GettingRegisteringLocationIdEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingTheResultsText() As String
            Get
                Return ResourceManager.GetString("GettingTheResultsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GoText() As String
            Get
                Return ResourceManager.GetString("GoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupsStartToEndText() As String
            Get
                Return ResourceManager.GetString("GroupsStartToEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HandshakingColonText() As String
            Get
                Return ResourceManager.GetString("HandshakingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HardwareLineColonText() As String
            Get
                Return ResourceManager.GetString("HardwareLineColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HashfileMustBeValidPathText() As String
            Get
                Return ResourceManager.GetString("HashfileMustBeValidPathText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HasNotesTooltip() As String
            Get
                Return ResourceManager.GetString("HasNotesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HelpImproveOurProductsText() As String
            Get
                Return ResourceManager.GetString("HelpImproveOurProductsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HelpMenuText() As String
            Get
                Return ResourceManager.GetString("HelpMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HelpText() As String
            Get
                Return ResourceManager.GetString("HelpText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HertzAbbrText() As String
            Get
                Return ResourceManager.GetString("HertzAbbrText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HistoryText() As String
            Get
                Return ResourceManager.GetString("HistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HomeText() As String
            Get
                Return ResourceManager.GetString("HomeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HostColonText() As String
            Get
                Return ResourceManager.GetString("HostColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HostIPAddressText() As String
            Get
                Return ResourceManager.GetString("HostIPAddressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HousekeepingAlreadyInProgressText() As String
            Get
                Return ResourceManager.GetString("HousekeepingAlreadyInProgressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HousekeepingCompletedText() As String
            Get
                Return ResourceManager.GetString("HousekeepingCompletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HousekeepingStartedText() As String
            Get
                Return ResourceManager.GetString("HousekeepingStartedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HTTPMethodColonText() As String
            Get
                Return ResourceManager.GetString("HTTPMethodColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HttpMethodGetText() As String
            Get
                Return ResourceManager.GetString("HttpMethodGetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HttpMethodPostText() As String
            Get
                Return ResourceManager.GetString("HttpMethodPostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HttpPortInvalidText() As String
            Get
                Return ResourceManager.GetString("HttpPortInvalidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IDText() As String
            Get
                Return ResourceManager.GetString("IDText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImageColonText() As String
            Get
                Return ResourceManager.GetString("ImageColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportAliasesText() As String
            Get
                Return ResourceManager.GetString("ImportAliasesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportantColonText() As String
            Get
                Return ResourceManager.GetString("ImportantColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportCompleteText() As String
            Get
                Return ResourceManager.GetString("ImportCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportCopyAll0NamesText() As String
            Get
                Return ResourceManager.GetString("ImportCopyAll0NamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportCtrlIText() As String
            Get
                Return ResourceManager.GetString("ImportCtrlIText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportedValueText() As String
            Get
                Return ResourceManager.GetString("ImportedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ImportedWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportExportFilesText() As String
            Get
                Return ResourceManager.GetString("ImportExportFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportExportText() As String
            Get
                Return ResourceManager.GetString("ImportExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportFromAFileText() As String
            Get
                Return ResourceManager.GetString("ImportFromAFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportGoogleCredentialsJsonFileText() As String
            Get
                Return ResourceManager.GetString("ImportGoogleCredentialsJsonFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportImageText() As String
            Get
                Return ResourceManager.GetString("ImportImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingFileValueIntoValueText() As String
            Get
                Return ResourceManager.GetString("ImportingFileValueIntoValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingText() As String
            Get
                Return ResourceManager.GetString("ImportingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingTheImage0Text() As String
            Get
                Return ResourceManager.GetString("ImportingTheImage0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportText() As String
            Get
                Return ResourceManager.GetString("ImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportTimeOptionsText() As String
            Get
                Return ResourceManager.GetString("ImportTimeOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportValueIntoValueSummaryText() As String
            Get
                Return ResourceManager.GetString("ImportValueIntoValueSummaryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IncludeDeletedItemsText() As String
            Get
                Return ResourceManager.GetString("IncludeDeletedItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IncludedFeaturesColonText() As String
            Get
                Return ResourceManager.GetString("IncludedFeaturesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IncludedInSubscriptionText() As String
            Get
                Return ResourceManager.GetString("IncludedInSubscriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IncludeSubDirectoriesText() As String
            Get
                Return ResourceManager.GetString("IncludeSubDirectoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IndexText() As String
            Get
                Return ResourceManager.GetString("IndexText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InformationColonText() As String
            Get
                Return ResourceManager.GetString("InformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InformationText() As String
            Get
                Return ResourceManager.GetString("InformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InfoText() As String
            Get
                Return ResourceManager.GetString("InfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialisedText() As String
            Get
                Return ResourceManager.GetString("InitialisedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialiseText() As String
            Get
                Return ResourceManager.GetString("InitialiseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialiseValueText() As String
            Get
                Return ResourceManager.GetString("InitialiseValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InsertFileTagText() As String
            Get
                Return ResourceManager.GetString("InsertFileTagText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InstallUninstallLicenseKeyText() As String
            Get
                Return ResourceManager.GetString("InstallUninstallLicenseKeyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InternalNotesText() As String
            Get
                Return ResourceManager.GetString("InternalNotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidAttributeTypeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("InvalidAttributeTypeSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidCategoryTypeText() As String
            Get
                Return ResourceManager.GetString("InvalidCategoryTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidDeletetypeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("InvalidDeletetypeSpecifiedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidGUIDErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidGUIDErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidOutputTypeErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidOutputTypeErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidReferenceErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidReferenceErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidSearchParametersText() As String
            Get
                Return ResourceManager.GetString("InvalidSearchParametersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidSymbol0Text() As String
            Get
                Return ResourceManager.GetString("InvalidSymbol0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidWithBracketsText() As String
            Get
                Return ResourceManager.GetString("InvalidWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IpAddressColonText() As String
            Get
                Return ResourceManager.GetString("IpAddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IssuesText() As String
            Get
                Return ResourceManager.GetString("IssuesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemCountColonText() As String
            Get
                Return ResourceManager.GetString("ItemCountColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemInfoText() As String
            Get
                Return ResourceManager.GetString("ItemInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemIsAlreadyInTheAliasesListText() As String
            Get
                Return ResourceManager.GetString("ItemIsAlreadyInTheAliasesListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemPropertiesText() As String
            Get
                Return ResourceManager.GetString("ItemPropertiesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemSelectionColonText() As String
            Get
                Return ResourceManager.GetString("ItemSelectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemText() As String
            Get
                Return ResourceManager.GetString("ItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTitlingColonText() As String
            Get
                Return ResourceManager.GetString("ItemTitlingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JobTitleColonValueText() As String
            Get
                Return ResourceManager.GetString("JobTitleColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JumpToColonText() As String
            Get
                Return ResourceManager.GetString("JumpToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JustificationColonText() As String
            Get
                Return ResourceManager.GetString("JustificationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property KeepConnectedText() As String
            Get
                Return ResourceManager.GetString("KeepConnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property KeyIsNullOrEmptyText() As String
            Get
                Return ResourceManager.GetString("KeyIsNullOrEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastCheckedColonText() As String
            Get
                Return ResourceManager.GetString("LastCheckedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastCheckedText() As String
            Get
                Return ResourceManager.GetString("LastCheckedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastLoginText() As String
            Get
                Return ResourceManager.GetString("LastLoginText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastMessageReceivedColonText() As String
            Get
                Return ResourceManager.GetString("LastMessageReceivedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastMessageReceivedTooltip() As String
            Get
                Return ResourceManager.GetString("LastMessageReceivedTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LatestUpdateCurrentDatePlaceholderText() As String
            Get
                Return ResourceManager.GetString("LatestUpdateCurrentDatePlaceholderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LatitudeColonText() As String
            Get
                Return ResourceManager.GetString("LatitudeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LaunchingNetshValueText() As String
            Get
                Return ResourceManager.GetString("LaunchingNetshValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LayoutText() As String
            Get
                Return ResourceManager.GetString("LayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LedText() As String
            Get
                Return ResourceManager.GetString("LedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LengthColonText() As String
            Get
                Return ResourceManager.GetString("LengthColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LengthColonValueText() As String
            Get
                Return ResourceManager.GetString("LengthColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LengthText() As String
            Get
                Return ResourceManager.GetString("LengthText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseColon0Text() As String
            Get
                Return ResourceManager.GetString("LicenseColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseDetailsText() As String
            Get
                Return ResourceManager.GetString("LicenseDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicensedFeaturesColonText() As String
            Get
                Return ResourceManager.GetString("LicensedFeaturesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicensedToColon0Text() As String
            Get
                Return ResourceManager.GetString("LicensedToColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseExpiredUsingEvaluationPeriodText() As String
            Get
                Return ResourceManager.GetString("LicenseExpiredUsingEvaluationPeriodText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseExpiryImminentAutoRenewText() As String
            Get
                Return ResourceManager.GetString("LicenseExpiryImminentAutoRenewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseKeyColonText() As String
            Get
                Return ResourceManager.GetString("LicenseKeyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseNameColonText() As String
            Get
                Return ResourceManager.GetString("LicenseNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicensePsquidColonText() As String
            Get
                Return ResourceManager.GetString("LicensePsquidColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseSourceColonText() As String
            Get
                Return ResourceManager.GetString("LicenseSourceColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseTypeColonText() As String
            Get
                Return ResourceManager.GetString("LicenseTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicensingInformationText() As String
            Get
                Return ResourceManager.GetString("LicensingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicensingNotValidText() As String
            Get
                Return ResourceManager.GetString("LicensingNotValidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LightThemeBackgroundColourTooltip() As String
            Get
                Return ResourceManager.GetString("LightThemeBackgroundColourTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LightThemeTextColourText() As String
            Get
                Return ResourceManager.GetString("LightThemeTextColourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LineFeedText() As String
            Get
                Return ResourceManager.GetString("LineFeedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListColonText() As String
            Get
                Return ResourceManager.GetString("ListColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListsColonText() As String
            Get
                Return ResourceManager.GetString("ListsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListText() As String
            Get
                Return ResourceManager.GetString("ListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListViewText() As String
            Get
                Return ResourceManager.GetString("ListViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LiveStreamText() As String
            Get
                Return ResourceManager.GetString("LiveStreamText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LiveText() As String
            Get
                Return ResourceManager.GetString("LiveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadedProfileValueText() As String
            Get
                Return ResourceManager.GetString("LoadedProfileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingPositionInformationFor0Text() As String
            Get
                Return ResourceManager.GetString("LoadingPositionInformationFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingSecurityDirectoryEllipsisText() As String
            Get
                Return ResourceManager.GetString("LoadingSecurityDirectoryEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingText() As String
            Get
                Return ResourceManager.GetString("LoadingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocalLoginStatusText() As String
            Get
                Return ResourceManager.GetString("LocalLoginStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocationColonText() As String
            Get
                Return ResourceManager.GetString("LocationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocationIsNullText() As String
            Get
                Return ResourceManager.GetString("LocationIsNullText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocationNameText() As String
            Get
                Return ResourceManager.GetString("LocationNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocationText() As String
            Get
                Return ResourceManager.GetString("LocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogExportText() As String
            Get
                Return ResourceManager.GetString("LogExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogfileCreatedText() As String
            Get
                Return ResourceManager.GetString("LogfileCreatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoggedInAsValueStringFormatText() As String
            Get
                Return ResourceManager.GetString("LoggedInAsValueStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoggingLevelColonText() As String
            Get
                Return ResourceManager.GetString("LoggingLevelColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoggingLevelMenuText() As String
            Get
                Return ResourceManager.GetString("LoggingLevelMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginFailedErrorText() As String
            Get
                Return ResourceManager.GetString("LoginFailedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginMenuText() As String
            Get
                Return ResourceManager.GetString("LoginMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginNameColonText() As String
            Get
                Return ResourceManager.GetString("LoginNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginNameText() As String
            Get
                Return ResourceManager.GetString("LoginNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginNameUpperCaseText() As String
            Get
                Return ResourceManager.GetString("LoginNameUpperCaseText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
