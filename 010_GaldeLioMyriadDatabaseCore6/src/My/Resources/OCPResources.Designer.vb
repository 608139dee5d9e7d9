Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class OCPResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.OCPResources", GetType(OCPResources).Assembly)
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
        
        Public Shared ReadOnly Property A20SecondTimeoutOccurredAttemptingToConnectToValueText() As String
            Get
                Return ResourceManager.GetString("A20SecondTimeoutOccurredAttemptingToConnectToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddAlternateStringText() As String
            Get
                Return ResourceManager.GetString("AddAlternateStringText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddANewOutputTooltip() As String
            Get
                Return ResourceManager.GetString("AddANewOutputTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddCarouselFileMenuItemText() As String
            Get
                Return ResourceManager.GetString("AddCarouselFileMenuItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddConnectionToPlayoutPromptText() As String
            Get
                Return ResourceManager.GetString("AddConnectionToPlayoutPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddedOutputValueText() As String
            Get
                Return ResourceManager.GetString("AddedOutputValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddedValueToTheBlueskyListText() As String
            Get
                Return ResourceManager.GetString("AddedValueToTheBlueskyListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddFileTooltip() As String
            Get
                Return ResourceManager.GetString("AddFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalFilesEgImagesText() As String
            Get
                Return ResourceManager.GetString("AdditionalFilesEgImagesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddOutputText() As String
            Get
                Return ResourceManager.GetString("AddOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddPlayedArtistsToABlueskyListColonText() As String
            Get
                Return ResourceManager.GetString("AddPlayedArtistsToABlueskyListColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTextMenuItemText() As String
            Get
                Return ResourceManager.GetString("AddTextMenuItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvancedTagsText() As String
            Get
                Return ResourceManager.GetString("AdvancedTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllOutputsFailedText() As String
            Get
                Return ResourceManager.GetString("AllOutputsFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllOutputsOKText() As String
            Get
                Return ResourceManager.GetString("AllOutputsOKText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyAnOCPConnectionConfiguredErrorText() As String
            Get
                Return ResourceManager.GetString("AlreadyAnOCPConnectionConfiguredErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlternateStringsToSendColonText() As String
            Get
                Return ResourceManager.GetString("AlternateStringsToSendColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysAppendTheseCharactersColonText() As String
            Get
                Return ResourceManager.GetString("AlwaysAppendTheseCharactersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysAppendThisTextColonText() As String
            Get
                Return ResourceManager.GetString("AlwaysAppendThisTextColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlwaysPublishTheseFilesText() As String
            Get
                Return ResourceManager.GetString("AlwaysPublishTheseFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureCreateFirewallExceptionsForMyriadOCPPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureCreateFirewallExceptionsForMyriadOCPPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToReleaseOnAirControlThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToReleaseOnAirControlThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArqivaDABOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("ArqivaDABOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArqivaDataServiceGatewaysColonText() As String
            Get
                Return ResourceManager.GetString("ArqivaDataServiceGatewaysColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AuthenticatedBlueskyHandleParenthesesText() As String
            Get
                Return ResourceManager.GetString("AuthenticatedBlueskyHandleParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyUpdateTheOutputsPeriodicallyText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyUpdateTheOutputsPeriodicallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioAppSettingsColonText() As String
            Get
                Return ResourceManager.GetString("GaldeLioAppSettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanOnlyHaveOneOfThisTypeOfOutputWithStandardLicenseText() As String
            Get
                Return ResourceManager.GetString("CanOnlyHaveOneOfThisTypeOfOutputWithStandardLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanOnlyHaveValueOfThisTypeOfOutputWithStandardLicenseText() As String
            Get
                Return ResourceManager.GetString("CanOnlyHaveValueOfThisTypeOfOutputWithStandardLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CarouselFileHelpMenuItemText() As String
            Get
                Return ResourceManager.GetString("CarouselFileHelpMenuItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeDatabaseMyriadOCPIsUsingPromptText() As String
            Get
                Return ResourceManager.GetString("ChangeDatabaseMyriadOCPIsUsingPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeTextFormatTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeTextFormatTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingCommandLineDatabaseValueExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingCommandLineDatabaseValueExistsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingDatabaseInSettingsValueExistsEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingDatabaseInSettingsValueExistsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CloseTheConnectionAfterSendingTheUpdateText() As String
            Get
                Return ResourceManager.GetString("CloseTheConnectionAfterSendingTheUpdateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CollapseAllStationsMenuText() As String
            Get
                Return ResourceManager.GetString("CollapseAllStationsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommunicatingWithTheDABifyServiceErrorText() As String
            Get
                Return ResourceManager.GetString("CommunicatingWithTheDABifyServiceErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionAddedReOpenStationRequiredText() As String
            Get
                Return ResourceManager.GetString("ConnectionAddedReOpenStationRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionCouldNotBeMadeNetworkProblemOrNoDABServerListeningText() As String
            Get
                Return ResourceManager.GetString("ConnectionCouldNotBeMadeNetworkProblemOrNoDABServerListeningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionFailedStatusCodeValueText() As String
            Get
                Return ResourceManager.GetString("ConnectionFailedStatusCodeValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionFailedValueText() As String
            Get
                Return ResourceManager.GetString("ConnectionFailedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionSuccessfulResponseValueText() As String
            Get
                Return ResourceManager.GetString("ConnectionSuccessfulResponseValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionUpdatedReopenStationOnMyriadPlayoutComputerText() As String
            Get
                Return ResourceManager.GetString("ConnectionUpdatedReopenStationOnMyriadPlayoutComputerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ContactHelloGaldelioComForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("ContactHelloGaldelioComForMoreInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotReadSecurityPermissionsFromRemoteDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadSecurityPermissionsFromRemoteDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentInformationText() As String
            Get
                Return ResourceManager.GetString("CurrentInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentItemChangedValueText() As String
            Get
                Return ResourceManager.GetString("CurrentItemChangedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentItemClearedText() As String
            Get
                Return ResourceManager.GetString("CurrentItemClearedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DABifyOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("DABifyOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DABifyServiceAddressColonText() As String
            Get
                Return ResourceManager.GetString("DABifyServiceAddressColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DABifyStationIDColonText() As String
            Get
                Return ResourceManager.GetString("DABifyStationIDColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DABOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("DABOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DataSourceIDText() As String
            Get
                Return ResourceManager.GetString("DataSourceIDText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelaySendingTheInformationForColonText() As String
            Get
                Return ResourceManager.GetString("DelaySendingTheInformationForColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DelaySendTheInformationByColonText() As String
            Get
                Return ResourceManager.GetString("DelaySendTheInformationByColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteFileTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingTheOutputErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingTheOutputErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationFileCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("DestinationFileCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationFilenamesOnFtpServersCannotContainDriveLettersEGDMyfolderFileHtmlText() As String
            Get
                Return ResourceManager.GetString("DestinationFilenamesOnFtpServersCannotContainDriveLettersEGDMyfolderFileHtmlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationFileText() As String
            Get
                Return ResourceManager.GetString("DestinationFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayCurrentInfoText() As String
            Get
                Return ResourceManager.GetString("DisplayCurrentInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadOutputsFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("DownloadOutputsFromRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditFileTooltip() As String
            Get
                Return ResourceManager.GetString("EditFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditOutputTooltip() As String
            Get
                Return ResourceManager.GetString("EditOutputTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditWordsText() As String
            Get
                Return ResourceManager.GetString("EditWordsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EmailAddressHandleColonText() As String
            Get
                Return ResourceManager.GetString("EmailAddressHandleColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnterStringToAddToAlternateStringsText() As String
            Get
                Return ResourceManager.GetString("EnterStringToAddToAlternateStringsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorUpdatingDABValueText() As String
            Get
                Return ResourceManager.GetString("ErrorUpdatingDABValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorUpdatingOutputText() As String
            Get
                Return ResourceManager.GetString("ErrorUpdatingOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExamplesSomeAvailableOcpTagsColonText() As String
            Get
                Return ResourceManager.GetString("ExamplesSomeAvailableOcpTagsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExpandAllStationsMenuText() As String
            Get
                Return ResourceManager.GetString("ExpandAllStationsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportOutputSettingsText() As String
            Get
                Return ResourceManager.GetString("ExportOutputSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExtendedInformationTagsText() As String
            Get
                Return ResourceManager.GetString("ExtendedInformationTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToAddValueToTheBlueskyListText() As String
            Get
                Return ResourceManager.GetString("FailedToAddValueToTheBlueskyListText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToClearTravelFlagValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToClearTravelFlagValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToDeleteOutputDABIPSerialLogFilesFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteOutputDABIPSerialLogFilesFromValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToReloadDatabaseSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReloadDatabaseSettingsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToReloadStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReloadStationSettingsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToSendToAppValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendToAppValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToSendToBlueskyValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendToBlueskyValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToSendToFacebookValueText() As String
            Get
                Return ResourceManager.GetString("FailedToSendToFacebookValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToSendToTCPConnectionText() As String
            Get
                Return ResourceManager.GetString("FailedToSendToTCPConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToSetTravelFlagValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToSetTravelFlagValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToUpdateOutputValueMessageText() As String
            Get
                Return ResourceManager.GetString("FailedToUpdateOutputValueMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenameToUseWhenNoImageText() As String
            Get
                Return ResourceManager.GetString("FilenameToUseWhenNoImageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("FileOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilesToPublishColonText() As String
            Get
                Return ResourceManager.GetString("FilesToPublishColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FirstStationText() As String
            Get
                Return ResourceManager.GetString("FirstStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForceAllOutputsToSendAnUpdateTooltip() As String
            Get
                Return ResourceManager.GetString("ForceAllOutputsToSendAnUpdateTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatCreatorInfoText() As String
            Get
                Return ResourceManager.GetString("FormatCreatorInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatForSimpleTextFieldColonText() As String
            Get
                Return ResourceManager.GetString("FormatForSimpleTextFieldColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatTextTabCaptionText() As String
            Get
                Return ResourceManager.GetString("FormatTextTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FormatToUseWhenCreatingTheTextColonText() As String
            Get
                Return ResourceManager.GetString("FormatToUseWhenCreatingTheTextColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FoundOcpLocationId0Text() As String
            Get
                Return ResourceManager.GetString("FoundOcpLocationId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPConnectedToValueText() As String
            Get
                Return ResourceManager.GetString("FTPConnectedToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPConnectingToValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FTPConnectingToValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FtpServerMustBeFtpServerNameOnlyMustNotContainAnyPathInformationText() As String
            Get
                Return ResourceManager.GetString("FtpServerMustBeFtpServerNameOnlyMustNotContainAnyPathInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FTPUploadErrorText() As String
            Get
                Return ResourceManager.GetString("FTPUploadErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneralTagsText() As String
            Get
                Return ResourceManager.GetString("GeneralTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingDatabaseConnectionToWriteSettingsForStationId0Text() As String
            Get
                Return ResourceManager.GetString("GettingDatabaseConnectionToWriteSettingsForStationId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HideAnyOutputsThatRequireMyriadOCPProText() As String
            Get
                Return ResourceManager.GetString("HideAnyOutputsThatRequireMyriadOCPProText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HostCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("HostCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HostCannotContainProtocolPrefixText() As String
            Get
                Return ResourceManager.GetString("HostCannotContainProtocolPrefixText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HTTPOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("HTTPOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportAnOutputFromASettingsFileTooltip() As String
            Get
                Return ResourceManager.GetString("ImportAnOutputFromASettingsFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportedAtValueText() As String
            Get
                Return ResourceManager.GetString("ImportedAtValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportFromOCPV4OCPSETitleText() As String
            Get
                Return ResourceManager.GetString("ImportFromOCPV4OCPSETitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportOutputsFromOCPV4OCPSEMenuText() As String
            Get
                Return ResourceManager.GetString("ImportOutputsFromOCPV4OCPSEMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportOutputsText() As String
            Get
                Return ResourceManager.GetString("ImportOutputsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InsertOcpTagText() As String
            Get
                Return ResourceManager.GetString("InsertOcpTagText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidOutputTypeText() As String
            Get
                Return ResourceManager.GetString("InvalidOutputTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IPSerialOutputOptionsText() As String
            Get
                Return ResourceManager.GetString("IPSerialOutputOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IssuerColonText() As String
            Get
                Return ResourceManager.GetString("IssuerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTypeContentTypeTagsText() As String
            Get
                Return ResourceManager.GetString("ItemTypeContentTypeTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property KeepConnectionOpenAfterSendingAnUpdateText() As String
            Get
                Return ResourceManager.GetString("KeepConnectionOpenAfterSendingAnUpdateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property KeyIDColonText() As String
            Get
                Return ResourceManager.GetString("KeyIDColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LimitEachMessageToColonText() As String
            Get
                Return ResourceManager.GetString("LimitEachMessageToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadedOcpSettingsFromColonText() As String
            Get
                Return ResourceManager.GetString("LoadedOcpSettingsFromColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadingTheOutputSettingsFileErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingTheOutputSettingsFileErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogDABAndSerialToColonText() As String
            Get
                Return ResourceManager.GetString("LogDABAndSerialToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManualUpdateMenuText() As String
            Get
                Return ResourceManager.GetString("ManualUpdateMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaximumNumberOfCharactersToSendColonText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfCharactersToSendColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MayNeedToRestartMyriadOCPToChooseNewDatabaseText() As String
            Get
                Return ResourceManager.GetString("MayNeedToRestartMyriadOCPToChooseNewDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageSuffixColonText() As String
            Get
                Return ResourceManager.GetString("MessageSuffixColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MultipleFilesText() As String
            Get
                Return ResourceManager.GetString("MultipleFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustAuthenticateWithBlueskyErrorText() As String
            Get
                Return ResourceManager.GetString("MustAuthenticateWithBlueskyErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustSelectBlueksyListToAddArtistsToErrorText() As String
            Get
                Return ResourceManager.GetString("MustSelectBlueksyListToAddArtistsToErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NetworkAddressCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("NetworkAddressCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NextToPlayTabCaptionText() As String
            Get
                Return ResourceManager.GetString("NextToPlayTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFacebookAccessTokenOrHasExpiredReAuthRequiredText() As String
            Get
                Return ResourceManager.GetString("NoFacebookAccessTokenOrHasExpiredReAuthRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFacebookPageSelectedErrorText() As String
            Get
                Return ResourceManager.GetString("NoFacebookPageSelectedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFilesConfiguredText() As String
            Get
                Return ResourceManager.GetString("NoFilesConfiguredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoOutputsConfiguredText() As String
            Get
                Return ResourceManager.GetString("NoOutputsConfiguredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPathForDABSerialLoggingIsSetErrorText() As String
            Get
                Return ResourceManager.GetString("NoPathForDABSerialLoggingIsSetErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoSettingsToReadText() As String
            Get
                Return ResourceManager.GetString("NoSettingsToReadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotAddedAnyFilesToOutputDoYouWantToContinuePromptText() As String
            Get
                Return ResourceManager.GetString("NotAddedAnyFilesToOutputDoYouWantToContinuePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotEnteredPasswordForBlueskyAccountErrorText() As String
            Get
                Return ResourceManager.GetString("NotEnteredPasswordForBlueskyAccountErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NotSelectedAnyLegacyOutputsToImportErrorText() As String
            Get
                Return ResourceManager.GetString("NotSelectedAnyLegacyOutputsToImportErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingChangedEmptyText() As String
            Get
                Return ResourceManager.GetString("NowPlayingChangedEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingChangedStartValueText() As String
            Get
                Return ResourceManager.GetString("NowPlayingChangedStartValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingInfoNotFoundText() As String
            Get
                Return ResourceManager.GetString("NowPlayingInfoNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NowPlayingTabCaptionText() As String
            Get
                Return ResourceManager.GetString("NowPlayingTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPCannotSendHTTPRequestToLocalMachineText() As String
            Get
                Return ResourceManager.GetString("OCPCannotSendHTTPRequestToLocalMachineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPCannotSendHTTPRequestToLocalNetworkText() As String
            Get
                Return ResourceManager.GetString("OCPCannotSendHTTPRequestToLocalNetworkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPCannotSendIPRequestToLocalMachineText() As String
            Get
                Return ResourceManager.GetString("OCPCannotSendIPRequestToLocalMachineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPCannotSendIPRequestToLocalNetworkText() As String
            Get
                Return ResourceManager.GetString("OCPCannotSendIPRequestToLocalNetworkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OcpFeedbackSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("OcpFeedbackSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPIsRunningTaskbarText() As String
            Get
                Return ResourceManager.GetString("OCPIsRunningTaskbarText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OcpLocationInformationWasNotWrittenToDatabaseText() As String
            Get
                Return ResourceManager.GetString("OcpLocationInformationWasNotWrittenToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPSettingsChangedReloadingSettingsText() As String
            Get
                Return ResourceManager.GetString("OCPSettingsChangedReloadingSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OcpSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("OcpSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPStationReferenceColonText() As String
            Get
                Return ResourceManager.GetString("OCPStationReferenceColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPStationSettingsTitleText() As String
            Get
                Return ResourceManager.GetString("OCPStationSettingsTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyUpdateOutputWhenInfoHasChangedText() As String
            Get
                Return ResourceManager.GetString("OnlyUpdateOutputWhenInfoHasChangedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyUseAlternateStringsWhenScriptEmptyText() As String
            Get
                Return ResourceManager.GetString("OnlyUseAlternateStringsWhenScriptEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCommandOnDatabaseToReadOCPStationErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningCommandOnDatabaseToReadOCPStationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadOCPStationErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadOCPStationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningTempFileToShowTagsErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningTempFileToShowTagsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMyriadOCPText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadOCPText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OptionsRequiresMyriadOCPProToEditParenthesesColonText() As String
            Get
                Return ResourceManager.GetString("OptionsRequiresMyriadOCPProToEditParenthesesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputCannotBeReplicatedInfo1Text() As String
            Get
                Return ResourceManager.GetString("OutputCannotBeReplicatedInfo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputCannotBeReplicatedInfo2Text() As String
            Get
                Return ResourceManager.GetString("OutputCannotBeReplicatedInfo2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputCannotBeReplicatedInfo3Text() As String
            Get
                Return ResourceManager.GetString("OutputCannotBeReplicatedInfo3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputCouldNotBeAddedBecauseErrorText() As String
            Get
                Return ResourceManager.GetString("OutputCouldNotBeAddedBecauseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputDetailsText() As String
            Get
                Return ResourceManager.GetString("OutputDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputFormatColonText() As String
            Get
                Return ResourceManager.GetString("OutputFormatColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputFormatRequiresMyriadOCPProParenthesesText() As String
            Get
                Return ResourceManager.GetString("OutputFormatRequiresMyriadOCPProParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputFormatText() As String
            Get
                Return ResourceManager.GetString("OutputFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputHistoryHeaderText() As String
            Get
                Return ResourceManager.GetString("OutputHistoryHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputNameOutputText() As String
            Get
                Return ResourceManager.GetString("OutputNameOutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputNotSupportedWithOCPStandardContactGaldelioComForInformationOnUpgradingText() As String
            Get
                Return ResourceManager.GetString("OutputNotSupportedWithOCPStandardContactGaldelioComForInformationOnUpgradingText" &
                        "", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputNotSupportedWithStandardLicenseText() As String
            Get
                Return ResourceManager.GetString("OutputNotSupportedWithStandardLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputSettingsAreNotForThisOutputTypeText() As String
            Get
                Return ResourceManager.GetString("OutputSettingsAreNotForThisOutputTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputsText() As String
            Get
                Return ResourceManager.GetString("OutputsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputText() As String
            Get
                Return ResourceManager.GetString("OutputText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OutputTypeNotSupportedText() As String
            Get
                Return ResourceManager.GetString("OutputTypeNotSupportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PleaseEnterAnAddressPortInFormAddressPortText() As String
            Get
                Return ResourceManager.GetString("PleaseEnterAnAddressPortInFormAddressPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PopulateWithThisMediaItemsInfoText() As String
            Get
                Return ResourceManager.GetString("PopulateWithThisMediaItemsInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PortIsOutsideValidRange1To0Text() As String
            Get
                Return ResourceManager.GetString("PortIsOutsideValidRange1To0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PortIsOutsideValidRangeOf0To1Text() As String
            Get
                Return ResourceManager.GetString("PortIsOutsideValidRangeOf0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PostSocialMessageMenuText() As String
            Get
                Return ResourceManager.GetString("PostSocialMessageMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProblemUpdatingOutputsValueText() As String
            Get
                Return ResourceManager.GetString("ProblemUpdatingOutputsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingMessageFromDABifyErrorText() As String
            Get
                Return ResourceManager.GetString("ProcessingMessageFromDABifyErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProgressiveUpdatesOnServersInfo1Text() As String
            Get
                Return ResourceManager.GetString("ProgressiveUpdatesOnServersInfo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProgressiveUpdatesOnServersInfo2Text() As String
            Get
                Return ResourceManager.GetString("ProgressiveUpdatesOnServersInfo2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProgressiveUpdatesOnServersInfo3Text() As String
            Get
                Return ResourceManager.GetString("ProgressiveUpdatesOnServersInfo3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PublishAdditionalFilesToTheseLocationsText() As String
            Get
                Return ResourceManager.GetString("PublishAdditionalFilesToTheseLocationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PublishToAnFTPServerColonText() As String
            Get
                Return ResourceManager.GetString("PublishToAnFTPServerColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PushMetadataToAnIpAddressOverTcpOrUdpOrToComPortText() As String
            Get
                Return ResourceManager.GetString("PushMetadataToAnIpAddressOverTcpOrUdpOrToComPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PushMetadataToArqivasDabPlatformText() As String
            Get
                Return ResourceManager.GetString("PushMetadataToArqivasDabPlatformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PushMetadataToDabServerText() As String
            Get
                Return ResourceManager.GetString("PushMetadataToDabServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PushMetadataToFileOrFtpServerText() As String
            Get
                Return ResourceManager.GetString("PushMetadataToFileOrFtpServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PushMetadataToHttpOrHttpsUrlText() As String
            Get
                Return ResourceManager.GetString("PushMetadataToHttpOrHttpsUrlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingLocalOCPStationOutputsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLocalOCPStationOutputsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingOcpLocationForStationId0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingOcpLocationForStationId0FromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingOCPStationFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingOCPStationFromDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingRemoteOCPStationOutputsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingRemoteOCPStationOutputsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingTheOutputSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheOutputSettingsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReceivedServiceNotificationToReloadDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ReceivedServiceNotificationToReloadDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReceivedServiceNotificationToReloadStationAttributesValueText() As String
            Get
                Return ResourceManager.GetString("ReceivedServiceNotificationToReloadStationAttributesValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReceivedServiceNotificationToReloadStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("ReceivedServiceNotificationToReloadStationSettingsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReleasedOnairControlText() As String
            Get
                Return ResourceManager.GetString("ReleasedOnairControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReleasingOnairControlText() As String
            Get
                Return ResourceManager.GetString("ReleasingOnairControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReloadedAllStationAttributesValueText() As String
            Get
                Return ResourceManager.GetString("ReloadedAllStationAttributesValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReloadedDatabaseSettingsValueText() As String
            Get
                Return ResourceManager.GetString("ReloadedDatabaseSettingsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReloadedStationSettingsValueText() As String
            Get
                Return ResourceManager.GetString("ReloadedStationSettingsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAnyTextBetweenLtAndGtFromThePresenterAndShowFieldsText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyTextBetweenLtAndGtFromThePresenterAndShowFieldsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAnyTextBetweenLtAndGtFromTheTitleAndArtistFieldsText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyTextBetweenLtAndGtFromTheTitleAndArtistFieldsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveOutputTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveOutputTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveStationFromOCPPromptText() As String
            Get
                Return ResourceManager.GetString("RemoveStationFromOCPPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveThisOutputPromptText() As String
            Get
                Return ResourceManager.GetString("RemoveThisOutputPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReplicateOutputSettingsWithRemoteStationText() As String
            Get
                Return ResourceManager.GetString("ReplicateOutputSettingsWithRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestedOnairControlIsController0Text() As String
            Get
                Return ResourceManager.GetString("RequestedOnairControlIsController0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestingOnairControlText() As String
            Get
                Return ResourceManager.GetString("RequestingOnairControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequiresOCPProLicenseTooltip() As String
            Get
                Return ResourceManager.GetString("RequiresOCPProLicenseTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RESMustBeRunningV671OrHigherToEnableOCPReplicationErrorText() As String
            Get
                Return ResourceManager.GetString("RESMustBeRunningV671OrHigherToEnableOCPReplicationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResponseCodeIfAnyText() As String
            Get
                Return ResourceManager.GetString("ResponseCodeIfAnyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestartMyriadOCPForFirewallChangesPromptText() As String
            Get
                Return ResourceManager.GetString("RestartMyriadOCPForFirewallChangesPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestoredStationStateText() As String
            Get
                Return ResourceManager.GetString("RestoredStationStateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RunInProModeChoosingNoWillSetStandardModeStationsHaveOCPProEnabledPromptText() As String
            Get
                Return ResourceManager.GetString("RunInProModeChoosingNoWillSetStandardModeStationsHaveOCPProEnabledPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingOutputSettingsToFileErrorText() As String
            Get
                Return ResourceManager.GetString("SavingOutputSettingsToFileErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingTheFileSettingsText() As String
            Get
                Return ResourceManager.GetString("SavingTheFileSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingTheLegacyOutputErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheLegacyOutputErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingTheOutputSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheOutputSettingsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecondsAfterTheCurrentItemChangesText() As String
            Get
                Return ResourceManager.GetString("SecondsAfterTheCurrentItemChangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecretColonText() As String
            Get
                Return ResourceManager.GetString("SecretColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SeeAListOfAllTagsText() As String
            Get
                Return ResourceManager.GetString("SeeAListOfAllTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectDestinationFileTooltip() As String
            Get
                Return ResourceManager.GetString("SelectDestinationFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectSettingsFileText() As String
            Get
                Return ResourceManager.GetString("SelectSettingsFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendAdvertBreakNotificationsToDabifyPlatformText() As String
            Get
                Return ResourceManager.GetString("SendAdvertBreakNotificationsToDabifyPlatformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendDataOnURLEvenForPOSTMethodText() As String
            Get
                Return ResourceManager.GetString("SendDataOnURLEvenForPOSTMethodText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendDLSFailedStatusCodeValueText() As String
            Get
                Return ResourceManager.GetString("SendDLSFailedStatusCodeValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendDLSFailedValueText() As String
            Get
                Return ResourceManager.GetString("SendDLSFailedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendNowPlayingInformationToGaldeLioWebsitePlayerSmartSpeakerAndOrMobileAppText() As String
            Get
                Return ResourceManager.GetString("SendNowPlayingInformationToGaldeLioWebsitePlayerSmartSpeakerAndOrMobileAppText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SendOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendWhenTravelEndsColonText() As String
            Get
                Return ResourceManager.GetString("SendWhenTravelEndsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendWhenTravelStartsColonText() As String
            Get
                Return ResourceManager.GetString("SendWhenTravelStartsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SentAsInAppNotificationTooltip() As String
            Get
                Return ResourceManager.GetString("SentAsInAppNotificationTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SerialSettingsShouldBeInFormDdddDDDEG9600801Text() As String
            Get
                Return ResourceManager.GetString("SerialSettingsShouldBeInFormDdddDDDEG9600801Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServiceNameCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("ServiceNameCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ServiceNameColonText() As String
            Get
                Return ResourceManager.GetString("ServiceNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingOcpLocationText() As String
            Get
                Return ResourceManager.GetString("SettingOcpLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowInfoTabCaptionText() As String
            Get
                Return ResourceManager.GetString("ShowInfoTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowOutputsAllowedWithAStandardOCPLicenseTooltip() As String
            Get
                Return ResourceManager.GetString("ShowOutputsAllowedWithAStandardOCPLicenseTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowPresenterTagsText() As String
            Get
                Return ResourceManager.GetString("ShowPresenterTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowUpdateCancelledBeforeCouldCompleteText() As String
            Get
                Return ResourceManager.GetString("ShowUpdateCancelledBeforeCouldCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowUpdateCancelledText() As String
            Get
                Return ResourceManager.GetString("ShowUpdateCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SimpleTextText() As String
            Get
                Return ResourceManager.GetString("SimpleTextText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkippingOcpAsPerCommandLineRequestText() As String
            Get
                Return ResourceManager.GetString("SkippingOcpAsPerCommandLineRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SomeOutputsFailedText() As String
            Get
                Return ResourceManager.GetString("SomeOutputsFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceFileCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("SourceFileCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceTextOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SourceTextOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecialTagsText() As String
            Get
                Return ResourceManager.GetString("SpecialTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StandardModeOverrideParenthesesText() As String
            Get
                Return ResourceManager.GetString("StandardModeOverrideParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartAllStationsMenuText() As String
            Get
                Return ResourceManager.GetString("StartAllStationsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingOCPEngineSplashText() As String
            Get
                Return ResourceManager.GetString("StartingOCPEngineSplashText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingOCPStationValueText() As String
            Get
                Return ResourceManager.GetString("StartingOCPStationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationCannotBeUsedWithMyriadOCPNoStationEnablerCodeInfoText() As String
            Get
                Return ResourceManager.GetString("StationCannotBeUsedWithMyriadOCPNoStationEnablerCodeInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationHasNoAnOCPStationEnablerCodeErrorText() As String
            Get
                Return ResourceManager.GetString("StationHasNoAnOCPStationEnablerCodeErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationHistoryTabCaptionText() As String
            Get
                Return ResourceManager.GetString("StationHistoryTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationIdCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("StationIdCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("StationNotFoundErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationReferenceSetInMyriadPlayoutInfoText() As String
            Get
                Return ResourceManager.GetString("StationReferenceSetInMyriadPlayoutInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationsHeaderText() As String
            Get
                Return ResourceManager.GetString("StationsHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationsMenuText() As String
            Get
                Return ResourceManager.GetString("StationsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopAllStationsMenuText() As String
            Get
                Return ResourceManager.GetString("StopAllStationsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessfullyDownloadedOcpSettingsText() As String
            Get
                Return ResourceManager.GetString("SuccessfullyDownloadedOcpSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessSlashFailureStatusColonText() As String
            Get
                Return ResourceManager.GetString("SuccessSlashFailureStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextOptionsColonText() As String
            Get
                Return ResourceManager.GetString("TextOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheSettingsFileIsMalformedText() As String
            Get
                Return ResourceManager.GetString("TheSettingsFileIsMalformedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWindowWillCloseInText() As String
            Get
                Return ResourceManager.GetString("ThisWindowWillCloseInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimingAlternateTagsText() As String
            Get
                Return ResourceManager.GetString("TimingAlternateTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimingTagsText() As String
            Get
                Return ResourceManager.GetString("TimingTagsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TravelFlagColonText() As String
            Get
                Return ResourceManager.GetString("TravelFlagColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TravelInformationColonText() As String
            Get
                Return ResourceManager.GetString("TravelInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TravelOffText() As String
            Get
                Return ResourceManager.GetString("TravelOffText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TravelOnText() As String
            Get
                Return ResourceManager.GetString("TravelOnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TurnFlagOffColonText() As String
            Get
                Return ResourceManager.GetString("TurnFlagOffColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TurnOnTravelFlagColonText() As String
            Get
                Return ResourceManager.GetString("TurnOnTravelFlagColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownDestinationText() As String
            Get
                Return ResourceManager.GetString("UnknownDestinationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnknownTagValueText() As String
            Get
                Return ResourceManager.GetString("UnknownTagValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnsupportedOutputModeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedOutputModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCancelledBeforeItCouldCompleteText() As String
            Get
                Return ResourceManager.GetString("UpdateCancelledBeforeItCouldCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateCancelledText() As String
            Get
                Return ResourceManager.GetString("UpdateCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateDABOutputsColonText() As String
            Get
                Return ResourceManager.GetString("UpdateDABOutputsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatedOutputValueMessageText() As String
            Get
                Return ResourceManager.GetString("UpdatedOutputValueMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateEncodersColonText() As String
            Get
                Return ResourceManager.GetString("UpdateEncodersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateFileOutputsColonText() As String
            Get
                Return ResourceManager.GetString("UpdateFileOutputsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateHTTPOutputsColonText() As String
            Get
                Return ResourceManager.GetString("UpdateHTTPOutputsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateIsInProgressText() As String
            Get
                Return ResourceManager.GetString("UpdateIsInProgressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateNextToPlayText() As String
            Get
                Return ResourceManager.GetString("UpdateNextToPlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateNowPlayingText() As String
            Get
                Return ResourceManager.GetString("UpdateNowPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateOutputsIfShowPresenterChangesText() As String
            Get
                Return ResourceManager.GetString("UpdateOutputsIfShowPresenterChangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateOutputsIfShowTitleChangesText() As String
            Get
                Return ResourceManager.GetString("UpdateOutputsIfShowTitleChangesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateOutputsIfStartTimeInfoChangesByMoreThan1SecondText() As String
            Get
                Return ResourceManager.GetString("UpdateOutputsIfStartTimeInfoChangesByMoreThan1SecondText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateShowInfoText() As String
            Get
                Return ResourceManager.GetString("UpdateShowInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateStatusText() As String
            Get
                Return ResourceManager.GetString("UpdateStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateTCPUDPSerialOutputsColonText() As String
            Get
                Return ResourceManager.GetString("UpdateTCPUDPSerialOutputsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateTheOutputEvenWhenNoInfoText() As String
            Get
                Return ResourceManager.GetString("UpdateTheOutputEvenWhenNoInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingOcpLocationInformationInDatabaseForStationId0Text() As String
            Get
                Return ResourceManager.GetString("UpdatingOcpLocationInformationInDatabaseForStationId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingOutputsText() As String
            Get
                Return ResourceManager.GetString("UpdatingOutputsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadMediaImagesText() As String
            Get
                Return ResourceManager.GetString("UploadMediaImagesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadOutputsToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("UploadOutputsToRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserDoesNotHavePermissionToSynchroniseDataErrorText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToSynchroniseDataErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseSmartEditText() As String
            Get
                Return ResourceManager.GetString("UseSmartEditText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsuallyEmptyThisWillThenUseBskySocialText() As String
            Get
                Return ResourceManager.GetString("UsuallyEmptyThisWillThenUseBskySocialText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsuallyYourEmailAddressText() As String
            Get
                Return ResourceManager.GetString("UsuallyYourEmailAddressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueHeartbeatFailedText() As String
            Get
                Return ResourceManager.GetString("ValueHeartbeatFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueHeartbeatSuccessText() As String
            Get
                Return ResourceManager.GetString("ValueHeartbeatSuccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueOptionsRequiresMyriadOCPProParenthesesColonText() As String
            Get
                Return ResourceManager.GetString("ValueOptionsRequiresMyriadOCPProParenthesesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueOutputsDownloadedFromRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("ValueOutputsDownloadedFromRemoteSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueOutputsWereUploadedToRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("ValueOutputsWereUploadedToRemoteSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaitingForStationsToFinishExistingUpdatesText() As String
            Get
                Return ResourceManager.GetString("WaitingForStationsToFinishExistingUpdatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WritingOCPOutputValueText() As String
            Get
                Return ResourceManager.GetString("WritingOCPOutputValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouCanOnlyReplicateOcpOutputsViaConnectionToRESProfileBasedConnectionsAreNotSupportedText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyReplicateOcpOutputsViaConnectionToRESProfileBasedConnectionsAreNotSupporte" &
                        "dText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouHaveNotSpecifiedAnFtpProxyServerText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSpecifiedAnFtpProxyServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouHaveNotSpecifiedAnFtpServerText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSpecifiedAnFtpServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMayNeedToRestartMyriadOCPForAnyChangesToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("YouMayNeedToRestartMyriadOCPForAnyChangesToTakeEffectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustAddAtLeast1HostText() As String
            Get
                Return ResourceManager.GetString("YouMustAddAtLeast1HostText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterEitherUsernameOrBearerTokenYouCannotEnterBothText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterEitherUsernameOrBearerTokenYouCannotEnterBothText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterIpAddressDataSourceIdForEachArqivaDataServicesGatewayText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterIpAddressDataSourceIdForEachArqivaDataServicesGatewayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterIssuerAsSuppliedByArqivaText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterIssuerAsSuppliedByArqivaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterKeyIdAsSuppliedByArqivaText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterKeyIdAsSuppliedByArqivaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterSecretAsSuppliedByArqivaText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterSecretAsSuppliedByArqivaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterValidPortForEachGatewayFrom1To0Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidPortForEachGatewayFrom1To0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSelectComPortToSendToText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectComPortToSendToText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
