Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class GeneralResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.GeneralResources", GetType(GeneralResources).Assembly)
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
        
        Public Shared ReadOnly Property About0Text() As String
            Get
                Return ResourceManager.GetString("About0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutMenuText() As String
            Get
                Return ResourceManager.GetString("AboutMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutText() As String
            Get
                Return ResourceManager.GetString("AboutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AccountColonText() As String
            Get
                Return ResourceManager.GetString("AccountColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AccountNameColonText() As String
            Get
                Return ResourceManager.GetString("AccountNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AccountValueText() As String
            Get
                Return ResourceManager.GetString("AccountValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActionColonText() As String
            Get
                Return ResourceManager.GetString("ActionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActionText() As String
            Get
                Return ResourceManager.GetString("ActionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActionUpperCaseText() As String
            Get
                Return ResourceManager.GetString("ActionUpperCaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActiveText() As String
            Get
                Return ResourceManager.GetString("ActiveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivityLogMenuText() As String
            Get
                Return ResourceManager.GetString("ActivityLogMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAliasColonText() As String
            Get
                Return ResourceManager.GetString("AddAliasColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnImageText() As String
            Get
                Return ResourceManager.GetString("AddAnImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherScreenToThisLayoutText() As String
            Get
                Return ResourceManager.GetString("AddAnotherScreenToThisLayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAnotherTileToThisContainerText() As String
            Get
                Return ResourceManager.GetString("AddAnotherTileToThisContainerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddCategoryText() As String
            Get
                Return ResourceManager.GetString("AddCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddExampleTemplateText() As String
            Get
                Return ResourceManager.GetString("AddExampleTemplateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFrameCanOnlyContainSingleTileText() As String
            Get
                Return ResourceManager.GetString("AddFrameCanOnlyContainSingleTileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddingAttributeNamesFromFileText() As String
            Get
                Return ResourceManager.GetString("AddingAttributeNamesFromFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalLicenseCopyrightDetailsText() As String
            Get
                Return ResourceManager.GetString("AdditionalLicenseCopyrightDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalParametersColonText() As String
            Get
                Return ResourceManager.GetString("AdditionalParametersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddressColonText() As String
            Get
                Return ResourceManager.GetString("AddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddressColonValueText() As String
            Get
                Return ResourceManager.GetString("AddressColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddressText() As String
            Get
                Return ResourceManager.GetString("AddressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSubtractColonText() As String
            Get
                Return ResourceManager.GetString("AddSubtractColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTabCanContainMoreThanOneTileText() As String
            Get
                Return ResourceManager.GetString("AddTabCanContainMoreThanOneTileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddText() As String
            Get
                Return ResourceManager.GetString("AddText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddThisAliasToTheListText() As String
            Get
                Return ResourceManager.GetString("AddThisAliasToTheListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddThisComputerToListText() As String
            Get
                Return ResourceManager.GetString("AddThisComputerToListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddValueText() As String
            Get
                Return ResourceManager.GetString("AddValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AdvancedOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedOptionsText() As String
            Get
                Return ResourceManager.GetString("AdvancedOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AliasesColonStringFormatText() As String
            Get
                Return ResourceManager.GetString("AliasesColonStringFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property All0AttributeNamesText() As String
            Get
                Return ResourceManager.GetString("All0AttributeNamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllCategoriesText() As String
            Get
                Return ResourceManager.GetString("AllCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllItemsText() As String
            Get
                Return ResourceManager.GetString("AllItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowToBeEarlyByUpToColonText() As String
            Get
                Return ResourceManager.GetString("AllowToBeEarlyByUpToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllText() As String
            Get
                Return ResourceManager.GetString("AllText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter01Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter02Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter02Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter03Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter03Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter04Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter04Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter05Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter05Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlphabetLetter06Text() As String
            Get
                Return ResourceManager.GetString("AlphabetLetter06Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyDownloadedText() As String
            Get
                Return ResourceManager.GetString("AlreadyDownloadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysText() As String
            Get
                Return ResourceManager.GetString("AlwaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysisText() As String
            Get
                Return ResourceManager.GetString("AnalysisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AndText() As String
            Get
                Return ResourceManager.GetString("AndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredCreatingTheCertificateText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredCreatingTheCertificateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredItemValueText() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredItemValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyAvailableMetadataWillBeReadFromInsideTransportFileDuringImportText() As String
            Get
                Return ResourceManager.GetString("AnyAvailableMetadataWillBeReadFromInsideTransportFileDuringImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyFileThatMatchesThePatternBelowText() As String
            Get
                Return ResourceManager.GetString("AnyFileThatMatchesThePatternBelowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyText() As String
            Get
                Return ResourceManager.GetString("AnyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyWithBracketsText() As String
            Get
                Return ResourceManager.GetString("AnyWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppColonText() As String
            Get
                Return ResourceManager.GetString("AppColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationExitCompleteText() As String
            Get
                Return ResourceManager.GetString("ApplicationExitCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationNotFoundColon01Text() As String
            Get
                Return ResourceManager.GetString("ApplicationNotFoundColon01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationOptionsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("ApplicationOptionsTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("ApplicationSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationShutdownCompleteText() As String
            Get
                Return ResourceManager.GetString("ApplicationShutdownCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationText() As String
            Get
                Return ResourceManager.GetString("ApplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationUpperCaseText() As String
            Get
                Return ResourceManager.GetString("ApplicationUpperCaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplyPresetColonText() As String
            Get
                Return ResourceManager.GetString("ApplyPresetColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplySelectedPresetTooltip() As String
            Get
                Return ResourceManager.GetString("ApplySelectedPresetTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplyText() As String
            Get
                Return ResourceManager.GetString("ApplyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouAbsolutelySureYouWantToContinuePromptText() As String
            Get
                Return ResourceManager.GetString("AreYouAbsolutelySureYouWantToContinuePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureText() As String
            Get
                Return ResourceManager.GetString("AreYouSureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCloseAppPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseAppPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteTheImageText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteValueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArgumentsColonText() As String
            Get
                Return ResourceManager.GetString("ArgumentsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ASingleSpecifiedFileText() As String
            Get
                Return ResourceManager.GetString("ASingleSpecifiedFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AskText() As String
            Get
                Return ResourceManager.GetString("AskText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AtLeast0TimesExecutingRequestToSqlServerToBeNotifiedChangesTo12Text() As String
            Get
                Return ResourceManager.GetString("AtLeast0TimesExecutingRequestToSqlServerToBeNotifiedChangesTo12Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttachedColon01Text() As String
            Get
                Return ResourceManager.GetString("AttachedColon01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AttachingToExistingColon01Text() As String
            Get
                Return ResourceManager.GetString("AttachingToExistingColon01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AtText() As String
            Get
                Return ResourceManager.GetString("AtText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioColonText() As String
            Get
                Return ResourceManager.GetString("AudioColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioFileValueNotFoundErrorEllipsisText() As String
            Get
                Return ResourceManager.GetString("AudioFileValueNotFoundErrorEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioInputText() As String
            Get
                Return ResourceManager.GetString("AudioInputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioOutputText() As String
            Get
                Return ResourceManager.GetString("AudioOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioStatusColonText() As String
            Get
                Return ResourceManager.GetString("AudioStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioStreamColonText() As String
            Get
                Return ResourceManager.GetString("AudioStreamColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatedText() As String
            Get
                Return ResourceManager.GetString("AuthenticatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticateText() As String
            Get
                Return ResourceManager.GetString("AuthenticateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatingEllipsisText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatingWithFacebookErrorText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingWithFacebookErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticationErrorColonText() As String
            Get
                Return ResourceManager.GetString("AuthenticationErrorColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticationRequiredText() As String
            Get
                Return ResourceManager.GetString("AuthenticationRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthorisationCodeText() As String
            Get
                Return ResourceManager.GetString("AuthorisationCodeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthorisationRequiredForServiceAccessText() As String
            Get
                Return ResourceManager.GetString("AuthorisationRequiredForServiceAccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthorisationRequiredText() As String
            Get
                Return ResourceManager.GetString("AuthorisationRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyCheckingAvailableAudioDevicesText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCheckingAvailableAudioDevicesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyChooseCategoryBasedOnGoalsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyChooseCategoryBasedOnGoalsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyStartColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyStartColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AvailableProfilesColonText() As String
            Get
                Return ResourceManager.GetString("AvailableProfilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AverageLengthColonText() As String
            Get
                Return ResourceManager.GetString("AverageLengthColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackText() As String
            Get
                Return ResourceManager.GetString("BackText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasedOnValueText() As String
            Get
                Return ResourceManager.GetString("BasedOnValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasicMenuText() As String
            Get
                Return ResourceManager.GetString("BasicMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasicText() As String
            Get
                Return ResourceManager.GetString("BasicText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BearerTokenColonText() As String
            Get
                Return ResourceManager.GetString("BearerTokenColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BeforeAuthWithBlueskyNeedAccountNameAndPasswordText() As String
            Get
                Return ResourceManager.GetString("BeforeAuthWithBlueskyNeedAccountNameAndPasswordText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BGLightText() As String
            Get
                Return ResourceManager.GetString("BGLightText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BlueskyColonText() As String
            Get
                Return ResourceManager.GetString("BlueskyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BlueskyLoginCredentialsColonText() As String
            Get
                Return ResourceManager.GetString("BlueskyLoginCredentialsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BlueskySettingsColonText() As String
            Get
                Return ResourceManager.GetString("BlueskySettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BodyColonText() As String
            Get
                Return ResourceManager.GetString("BodyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioKnowledgeBase() As String
            Get
                Return ResourceManager.GetString("GaldeLioKnowledgeBase", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioStationNameColonText() As String
            Get
                Return ResourceManager.GetString("GaldeLioStationNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioText() As String
            Get
                Return ResourceManager.GetString("GaldeLioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioWebsiteText() As String
            Get
                Return ResourceManager.GetString("GaldeLioWebsiteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseEllipsisText() As String
            Get
                Return ResourceManager.GetString("BrowseEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForFolderText() As String
            Get
                Return ResourceManager.GetString("BrowseForFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForSourceFileText() As String
            Get
                Return ResourceManager.GetString("BrowseForSourceFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowserText() As String
            Get
                Return ResourceManager.GetString("BrowserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseText() As String
            Get
                Return ResourceManager.GetString("BrowseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BuildDateText() As String
            Get
                Return ResourceManager.GetString("BuildDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Built0Text() As String
            Get
                Return ResourceManager.GetString("Built0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ByColonText() As String
            Get
                Return ResourceManager.GetString("ByColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ByText() As String
            Get
                Return ResourceManager.GetString("ByText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledByUserText() As String
            Get
                Return ResourceManager.GetString("CancelledByUserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledText() As String
            Get
                Return ResourceManager.GetString("CancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledUpperText() As String
            Get
                Return ResourceManager.GetString("CancelledUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelledWithBracketsText() As String
            Get
                Return ResourceManager.GetString("CancelledWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancellingEllipsisText() As String
            Get
                Return ResourceManager.GetString("CancellingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancellingWithBracketsText() As String
            Get
                Return ResourceManager.GetString("CancellingWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelProcessText() As String
            Get
                Return ResourceManager.GetString("CancelProcessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelRequestedEllipsisWaitingText() As String
            Get
                Return ResourceManager.GetString("CancelRequestedEllipsisWaitingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelText() As String
            Get
                Return ResourceManager.GetString("CancelText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelTheProcessTooltip() As String
            Get
                Return ResourceManager.GetString("CancelTheProcessTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelThisActionTooltip() As String
            Get
                Return ResourceManager.GetString("CancelThisActionTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("CannotBeUndoneText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotConnectTo0Code1Text() As String
            Get
                Return ResourceManager.GetString("CannotConnectTo0Code1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotUploadContentNoAvailableSpaceErrorText() As String
            Get
                Return ResourceManager.GetString("CannotUploadContentNoAvailableSpaceErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CaptionColonText() As String
            Get
                Return ResourceManager.GetString("CaptionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CaptionText() As String
            Get
                Return ResourceManager.GetString("CaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CarriageReturnText() As String
            Get
                Return ResourceManager.GetString("CarriageReturnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriesText() As String
            Get
                Return ResourceManager.GetString("CategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategorisationColon() As String
            Get
                Return ResourceManager.GetString("CategorisationColon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryColonText() As String
            Get
                Return ResourceManager.GetString("CategoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryColonValueText() As String
            Get
                Return ResourceManager.GetString("CategoryColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryItemSelectionColonText() As String
            Get
                Return ResourceManager.GetString("CategoryItemSelectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryText() As String
            Get
                Return ResourceManager.GetString("CategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CertificateCreationSucceededText() As String
            Get
                Return ResourceManager.GetString("CertificateCreationSucceededText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CertificateImportSucceededText() As String
            Get
                Return ResourceManager.GetString("CertificateImportSucceededText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeEllipsisText() As String
            Get
                Return ResourceManager.GetString("ChangeEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangePasswordText() As String
            Get
                Return ResourceManager.GetString("ChangePasswordText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeText() As String
            Get
                Return ResourceManager.GetString("ChangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeThisImageText() As String
            Get
                Return ResourceManager.GetString("ChangeThisImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChannelDidNotSendAnyTestNotificationsText() As String
            Get
                Return ResourceManager.GetString("ChannelDidNotSendAnyTestNotificationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChannelNotFoundText() As String
            Get
                Return ResourceManager.GetString("ChannelNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChannelsColonText() As String
            Get
                Return ResourceManager.GetString("ChannelsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CharacteristicsText() As String
            Get
                Return ResourceManager.GetString("CharacteristicsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CharactersText() As String
            Get
                Return ResourceManager.GetString("CharactersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForNewFilesAtASpecificTimeEveryDayColonText() As String
            Get
                Return ResourceManager.GetString("CheckForNewFilesAtASpecificTimeEveryDayColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForNewFilesEveryColonText() As String
            Get
                Return ResourceManager.GetString("CheckForNewFilesEveryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForUpdatesAutomaticallyText() As String
            Get
                Return ResourceManager.GetString("CheckForUpdatesAutomaticallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForUpdatesForAllSupportAppsColonText() As String
            Get
                Return ResourceManager.GetString("CheckForUpdatesForAllSupportAppsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForUpdatesMenuText() As String
            Get
                Return ResourceManager.GetString("CheckForUpdatesMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForUpdatesText() As String
            Get
                Return ResourceManager.GetString("CheckForUpdatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCredentialsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingCredentialsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForAudioFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingForAudioFilesEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingLicenseText() As String
            Get
                Return ResourceManager.GetString("CheckingLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingTheUpdatesServerForAnyUpdatesForValueText() As String
            Get
                Return ResourceManager.GetString("CheckingTheUpdatesServerForAnyUpdatesForValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingValueItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingValueItemsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckNowText() As String
            Get
                Return ResourceManager.GetString("CheckNowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckNowTooltip() As String
            Get
                Return ResourceManager.GetString("CheckNowTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChildOfValueText() As String
            Get
                Return ResourceManager.GetString("ChildOfValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseExecutableToCompareVersionsAgainstText() As String
            Get
                Return ResourceManager.GetString("ChooseExecutableToCompareVersionsAgainstText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseSuitableItemFromThisSpecificCategoryColonText() As String
            Get
                Return ResourceManager.GetString("ChooseSuitableItemFromThisSpecificCategoryColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearAllCurrentDetailsText() As String
            Get
                Return ResourceManager.GetString("ClearAllCurrentDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearAllItemsInWeekOrAllItemsForSpecificDayTooltip() As String
            Get
                Return ResourceManager.GetString("ClearAllItemsInWeekOrAllItemsForSpecificDayTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearComparisonText() As String
            Get
                Return ResourceManager.GetString("ClearComparisonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearCredentialsText() As String
            Get
                Return ResourceManager.GetString("ClearCredentialsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearCtrlNText() As String
            Get
                Return ResourceManager.GetString("ClearCtrlNText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearDownloadedItemsListText() As String
            Get
                Return ResourceManager.GetString("ClearDownloadedItemsListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearItemsText() As String
            Get
                Return ResourceManager.GetString("ClearItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearModeText() As String
            Get
                Return ResourceManager.GetString("ClearModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearsQuickRecorderText() As String
            Get
                Return ResourceManager.GetString("ClearsQuickRecorderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearText() As String
            Get
                Return ResourceManager.GetString("ClearText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClickForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("ClickForMoreInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClickToRecordText() As String
            Get
                Return ResourceManager.GetString("ClickToRecordText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClientClosingText() As String
            Get
                Return ResourceManager.GetString("ClientClosingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CloseApplicationPromptText() As String
            Get
                Return ResourceManager.GetString("CloseApplicationPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosedFinalTidyupCompleteText() As String
            Get
                Return ResourceManager.GetString("ClosedFinalTidyupCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosedText() As String
            Get
                Return ResourceManager.GetString("ClosedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CloseText() As String
            Get
                Return ResourceManager.GetString("CloseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingAnyOrphanedAnywhereTunnelApplicationsText() As String
            Get
                Return ResourceManager.GetString("ClosingAnyOrphanedAnywhereTunnelApplicationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClosingText() As String
            Get
                Return ResourceManager.GetString("ClosingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColourColonText() As String
            Get
                Return ResourceManager.GetString("ColourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColoursColonText() As String
            Get
                Return ResourceManager.GetString("ColoursColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ColourText() As String
            Get
                Return ResourceManager.GetString("ColourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompanyNameColonValueText() As String
            Get
                Return ResourceManager.GetString("CompanyNameColonValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompanyNameText() As String
            Get
                Return ResourceManager.GetString("CompanyNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompareToExeText() As String
            Get
                Return ResourceManager.GetString("CompareToExeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComparisonColonText() As String
            Get
                Return ResourceManager.GetString("ComparisonColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComparisonExeVersionColonText() As String
            Get
                Return ResourceManager.GetString("ComparisonExeVersionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComparisonText() As String
            Get
                Return ResourceManager.GetString("ComparisonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompletedText() As String
            Get
                Return ResourceManager.GetString("CompletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompletedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("CompletedWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property COMPortColonText() As String
            Get
                Return ResourceManager.GetString("COMPortColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property COMPortExampleTooltip() As String
            Get
                Return ResourceManager.GetString("COMPortExampleTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property COMPortWatermarkText() As String
            Get
                Return ResourceManager.GetString("COMPortWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComputerColonText() As String
            Get
                Return ResourceManager.GetString("ComputerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComputerNameIpAddressColonText() As String
            Get
                Return ResourceManager.GetString("ComputerNameIpAddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComputersColonText() As String
            Get
                Return ResourceManager.GetString("ComputersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComputersText() As String
            Get
                Return ResourceManager.GetString("ComputersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ComputerUpperCaseText() As String
            Get
                Return ResourceManager.GetString("ComputerUpperCaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfigurationText() As String
            Get
                Return ResourceManager.GetString("ConfigurationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfirmNewPasswordColonText() As String
            Get
                Return ResourceManager.GetString("ConfirmNewPasswordColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedAsText() As String
            Get
                Return ResourceManager.GetString("ConnectedAsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedLoggingInEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectedLoggingInEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedText() As String
            Get
                Return ResourceManager.GetString("ConnectedText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
