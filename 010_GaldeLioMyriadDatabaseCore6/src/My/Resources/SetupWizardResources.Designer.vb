Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class SetupWizardResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.SetupWizardResources", GetType(SetupWizardResources).Assembly)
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
        
        Public Shared ReadOnly Property AllowGaldeLioToCollectAnonymousUsageDataToText() As String
            Get
                Return ResourceManager.GetString("AllowGaldeLioToCollectAnonymousUsageDataToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowEachStationToHaveOwnCategoriesTagsEtcText() As String
            Get
                Return ResourceManager.GetString("AllowEachStationToHaveOwnCategoriesTagsEtcText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyADatabaseCalledValueNeedToAlterStationNameText() As String
            Get
                Return ResourceManager.GetString("AlreadyADatabaseCalledValueNeedToAlterStationNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnalysisToolsExplanationInfoText() As String
            Get
                Return ResourceManager.GetString("AnalysisToolsExplanationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToCancelSetupQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelSetupQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportMyriadV4sFileLocationsQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportMyriadV4sFileLocationsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioSettingsCouldNotBeLoadedText() As String
            Get
                Return ResourceManager.GetString("AudioSettingsCouldNotBeLoadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyCreateAUserAccountQuestionText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyCreateAUserAccountQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyLoginToMyriadWhenItIsStartedQuestionText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyLoginToMyriadWhenItIsStartedQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BRAPIKeyQuestionText() As String
            Get
                Return ResourceManager.GetString("BRAPIKeyQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotUseNameValueAsItIsReservedText() As String
            Get
                Return ResourceManager.GetString("CannotUseNameValueAsItIsReservedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CarryingOutChecksOnTheDatabaseConfigurationErrorText() As String
            Get
                Return ResourceManager.GetString("CarryingOutChecksOnTheDatabaseConfigurationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategorisationStylePageTitleText() As String
            Get
                Return ResourceManager.GetString("CategorisationStylePageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriseSongsByGenreText() As String
            Get
                Return ResourceManager.GetString("CategoriseSongsByGenreText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoriseSongsByRotationText() As String
            Get
                Return ResourceManager.GetString("CategoriseSongsByRotationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingForMicrosoftLocalDBEngineText() As String
            Get
                Return ResourceManager.GetString("CheckingForMicrosoftLocalDBEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingLocalDBEngineInstalledOKText() As String
            Get
                Return ResourceManager.GetString("CheckingLocalDBEngineInstalledOKText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingParenthesesEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingParenthesesEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingTheFileAndDatabaseLocationsErrorText() As String
            Get
                Return ResourceManager.GetString("CheckingTheFileAndDatabaseLocationsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseDatabasePageTitleText() As String
            Get
                Return ResourceManager.GetString("ChooseDatabasePageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseExportFormatForScheduleProLogFilesText() As String
            Get
                Return ResourceManager.GetString("ChooseExportFormatForScheduleProLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChooseSetupTypeText() As String
            Get
                Return ResourceManager.GetString("ChooseSetupTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfiguringMyriadForTheFirstTimePart1Text() As String
            Get
                Return ResourceManager.GetString("ConfiguringMyriadForTheFirstTimePart1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConfiguringStationText() As String
            Get
                Return ResourceManager.GetString("ConfiguringStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectingToBroadcastDotRadioEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToBroadcastDotRadioEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionToSQLServerTestedSuccessfullyText() As String
            Get
                Return ResourceManager.GetString("ConnectionToSQLServerTestedSuccessfullyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingANewAccountInTheSecurityDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingANewAccountInTheSecurityDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingStationDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingStationDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingTheNewDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingTheNewDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingTheWebView2BrowserToNavigateToBroadcastDotRadioErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingTheWebView2BrowserToNavigateToBroadcastDotRadioErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DataAndMediaOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DataAndMediaOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseChecksText() As String
            Get
                Return ResourceManager.GetString("DatabaseChecksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseInformationColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseValueWasCreatedButCouldNotBeAccessedText() As String
            Get
                Return ResourceManager.GetString("DatabaseValueWasCreatedButCouldNotBeAccessedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DatabaseValueWasCreatedButInformationCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("DatabaseValueWasCreatedButInformationCouldNotBeReadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DataLocationsPageTitleText() As String
            Get
                Return ResourceManager.GetString("DataLocationsPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadingAndInstallingMicrosoftLocalDBErrorText() As String
            Get
                Return ResourceManager.GetString("DownloadingAndInstallingMicrosoftLocalDBErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadingLocalDBInstallerText() As String
            Get
                Return ResourceManager.GetString("DownloadingLocalDBInstallerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadingStationLogoFromBroadcastDotRadioErrorText() As String
            Get
                Return ResourceManager.GetString("DownloadingStationLogoFromBroadcastDotRadioErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadingTheInstallerErrorText() As String
            Get
                Return ResourceManager.GetString("DownloadingTheInstallerErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadStationInfoFromBroadcastDotRadioText() As String
            Get
                Return ResourceManager.GetString("DownloadStationInfoFromBroadcastDotRadioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoYouKnowTheBroadcastDotRadioAPIKeyForThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouKnowTheBroadcastDotRadioAPIKeyForThisStationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoYouWantUserAccountCreatedToAutomaticallyLoginQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantUserAccountCreatedToAutomaticallyLoginQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditSQLConnectionSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("EditSQLConnectionSettingsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnableBuiltInMyriadAdvertSpotSchedulerText() As String
            Get
                Return ResourceManager.GetString("EnableBuiltInMyriadAdvertSpotSchedulerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnableImportingAdvertSpotLogsFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("EnableImportingAdvertSpotLogsFromLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnableImportingScheduledLogFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("EnableImportingScheduledLogFromLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnablingUsToCollectAnonymousUsageInfoQuestionText() As String
            Get
                Return ResourceManager.GetString("EnablingUsToCollectAnonymousUsageInfoQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportFormatPageTitleText() As String
            Get
                Return ResourceManager.GetString("ExportFormatPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileAndDatabaseLocationsCouldNotBeSavedErrorText() As String
            Get
                Return ResourceManager.GetString("FileAndDatabaseLocationsCouldNotBeSavedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileLocationOfDataFilesColonText() As String
            Get
                Return ResourceManager.GetString("FileLocationOfDataFilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FinalOptionsPageTitleText() As String
            Get
                Return ResourceManager.GetString("FinalOptionsPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindOutMoreAboutSupportForThisExportFormatText() As String
            Get
                Return ResourceManager.GetString("FindOutMoreAboutSupportForThisExportFormatText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GetHelpMoreInformationAboutCategorisationText() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutCategorisationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GetHelpMoreInformationAboutSettingUpMyriadText() As String
            Get
                Return ResourceManager.GetString("GetHelpMoreInformationAboutSettingUpMyriadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HowDoYouWantToCategoriseYourMediaQuestionText() As String
            Get
                Return ResourceManager.GetString("HowDoYouWantToCategoriseYourMediaQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HowDoYouWantToManageYourMediaSchedulingQuestionText() As String
            Get
                Return ResourceManager.GetString("HowDoYouWantToManageYourMediaSchedulingQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HowDoYouWantToSetupMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("HowDoYouWantToSetupMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HowDoYouWantToSetupMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("HowDoYouWantToSetupMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HowDoYouWantToUseMyriadScheduleQuestionText() As String
            Get
                Return ResourceManager.GetString("HowDoYouWantToUseMyriadScheduleQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportAudioSettingsQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportAudioSettingsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportFileLocationSettingsQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportFileLocationSettingsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportFromMusic1Text() As String
            Get
                Return ResourceManager.GetString("ImportFromMusic1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportFromIxdeLinText() As String
            Get
                Return ResourceManager.GetString("ImportFromIxdeLinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportProgramSettingsQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportProgramSettingsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportSettingsFromMyriadV4Text() As String
            Get
                Return ResourceManager.GetString("ImportSettingsFromMyriadV4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportSettingsFromPlayout4Text() As String
            Get
                Return ResourceManager.GetString("ImportSettingsFromPlayout4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportSettingsPageTitleText() As String
            Get
                Return ResourceManager.GetString("ImportSettingsPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportSQLServerSettingsQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportSQLServerSettingsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Importv4Andv6SameFolderWarningText() As String
            Get
                Return ResourceManager.GetString("Importv4Andv6SameFolderWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InstallingLocaldbEngineText() As String
            Get
                Return ResourceManager.GetString("InstallingLocaldbEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LargestDriveWithBracketsText() As String
            Get
                Return ResourceManager.GetString("LargestDriveWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastAccessedColonText() As String
            Get
                Return ResourceManager.GetString("LastAccessedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastFewOptionsToChooseText() As String
            Get
                Return ResourceManager.GetString("LastFewOptionsToChooseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseCodePageTitleText() As String
            Get
                Return ResourceManager.GetString("LicenseCodePageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocalDBWillBeAutomaticallyDownloadedAndInstalledParenthesesText() As String
            Get
                Return ResourceManager.GetString("LocalDBWillBeAutomaticallyDownloadedAndInstalledParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginToBroadcastDotRadioText() As String
            Get
                Return ResourceManager.GetString("LoginToBroadcastDotRadioText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManuallyEnterLocationToStoreDataFilesInText() As String
            Get
                Return ResourceManager.GetString("ManuallyEnterLocationToStoreDataFilesInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaCategorisationOptionsText() As String
            Get
                Return ResourceManager.GetString("MediaCategorisationOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaLibraryExplanationInfoText() As String
            Get
                Return ResourceManager.GetString("MediaLibraryExplanationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSchedulingPageTitleText() As String
            Get
                Return ResourceManager.GetString("MediaSchedulingPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaWallExplanationInfoText() As String
            Get
                Return ResourceManager.GetString("MediaWallExplanationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MicrosoftLocaldbCouldNotBeInstalledInstallerReturnedErrorCodeText() As String
            Get
                Return ResourceManager.GetString("MicrosoftLocaldbCouldNotBeInstalledInstallerReturnedErrorCodeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterANameForYourStationDatabaseText() As String
            Get
                Return ResourceManager.GetString("MustEnterANameForYourStationDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterSomeValidLettersForYourStationNameText() As String
            Get
                Return ResourceManager.GetString("MustEnterSomeValidLettersForYourStationNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseStorageText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseStorageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutAppSettingsCouldNotBeSavedText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutAppSettingsCouldNotBeSavedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutSetupNowCompleteText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutSetupNowCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutSetupWizardText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutV4DataLocationSettingsCouldNotBeLoadedText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV4DataLocationSettingsCouldNotBeLoadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutV4ProgramSettingsCouldNotBeLoadedText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV4ProgramSettingsCouldNotBeLoadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleExplanationInfoText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleExplanationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleFor3rdPartyInfoText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleFor3rdPartyInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleProOptionsText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleProOptionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleRequiresLicenseAndStationEnablerContactPageQuestionText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleRequiresLicenseAndStationEnablerContactPageQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleSetupNowCompleteText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleSetupNowCompleteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleSetupWizardText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadSetupWizardText() As String
            Get
                Return ResourceManager.GetString("MyriadSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadWillCreateANewDatabaseSoItNeedsStationInfoText() As String
            Get
                Return ResourceManager.GetString("MyriadWillCreateANewDatabaseSoItNeedsStationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadWillUseTheDetectedLocalDBInstanceParenthesesText() As String
            Get
                Return ResourceManager.GetString("MyriadWillUseTheDetectedLocalDBInstanceParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadWillUseTheDetectedSQLServerInstanceParenthesesText() As String
            Get
                Return ResourceManager.GetString("MyriadWillUseTheDetectedSQLServerInstanceParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoOtherFeaturesToConfigureWithYourCurrentLicenseText() As String
            Get
                Return ResourceManager.GetString("NoOtherFeaturesToConfigureWithYourCurrentLicenseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnAirControlSettingsColonText() As String
            Get
                Return ResourceManager.GetString("OnAirControlSettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnceYouHaveCompletedSetupWizardYouCanReviewCategoriesText() As String
            Get
                Return ResourceManager.GetString("OnceYouHaveCompletedSetupWizardYouCanReviewCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningCreatingTheSecurityDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningCreatingTheSecurityDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OptionsForMediaMusicLinkSchedulingText() As String
            Get
                Return ResourceManager.GetString("OptionsForMediaMusicLinkSchedulingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PickDestinationFolderForYourExportedLogFilesColonText() As String
            Get
                Return ResourceManager.GetString("PickDestinationFolderForYourExportedLogFilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PowerfulAnalysisToolsText() As String
            Get
                Return ResourceManager.GetString("PowerfulAnalysisToolsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property QuickSetupForLocalUseSingleUserOnlyText() As String
            Get
                Return ResourceManager.GetString("QuickSetupForLocalUseSingleUserOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingLicenseInformationErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingLicenseInformationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingMyriadDatabasesText() As String
            Get
                Return ResourceManager.GetString("ReadingMyriadDatabasesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationInfoFromGaldeLioErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingStationInfoFromGaldeLioErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RetrieveStationDetailsFromBroadcastDotRadioTooltip() As String
            Get
                Return ResourceManager.GetString("RetrieveStationDetailsFromBroadcastDotRadioTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RunningInitialDatabaseSetupText() As String
            Get
                Return ResourceManager.GetString("RunningInitialDatabaseSetupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingFileDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("SavingFileDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleProPageTitleText() As String
            Get
                Return ResourceManager.GetString("ScheduleProPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingAdvertsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingAdvertsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingSongsAndLinksColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingSongsAndLinksColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectDatabaseOnOpenSettingLocationInfoText() As String
            Get
                Return ResourceManager.GetString("SelectDatabaseOnOpenSettingLocationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectDatabaseToOpenWhenMyriadPlayoutStartsColonText() As String
            Get
                Return ResourceManager.GetString("SelectDatabaseToOpenWhenMyriadPlayoutStartsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectPlayoutAutomationSystemThatYouWantToExportLogFilesToColonText() As String
            Get
                Return ResourceManager.GetString("SelectPlayoutAutomationSystemThatYouWantToExportLogFilesToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheDatabaseToOpenWhenMyriadScheduleStartsText() As String
            Get
                Return ResourceManager.GetString("SelectTheDatabaseToOpenWhenMyriadScheduleStartsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectTheSettingsToImportFromMyriadV4Text() As String
            Get
                Return ResourceManager.GetString("SelectTheSettingsToImportFromMyriadV4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpDatabaseText() As String
            Get
                Return ResourceManager.GetString("SettingUpDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpMyriadColonText() As String
            Get
                Return ResourceManager.GetString("SettingUpMyriadColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingUpSecurityText() As String
            Get
                Return ResourceManager.GetString("SettingUpSecurityText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetupASharedMyriadSystemForUseByOneOrMoreComputersText() As String
            Get
                Return ResourceManager.GetString("SetupASharedMyriadSystemForUseByOneOrMoreComputersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetupCompletePageTitleText() As String
            Get
                Return ResourceManager.GetString("SetupCompletePageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetUpDatabasePageTitleText() As String
            Get
                Return ResourceManager.GetString("SetUpDatabasePageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetupDbLocalOptionText() As String
            Get
                Return ResourceManager.GetString("SetupDbLocalOptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetupSharedMyriadSystemText() As String
            Get
                Return ResourceManager.GetString("SetupSharedMyriadSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetupTypeText() As String
            Get
                Return ResourceManager.GetString("SetupTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowAlbumTitleProminentlyAsWellAsAlbumPlayWarningsText() As String
            Get
                Return ResourceManager.GetString("ShowAlbumTitleProminentlyAsWellAsAlbumPlayWarningsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SmartInfoExplanationInfoText() As String
            Get
                Return ResourceManager.GetString("SmartInfoExplanationInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SomeOfTheKeyFeaturesInfoText() As String
            Get
                Return ResourceManager.GetString("SomeOfTheKeyFeaturesInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationEnablerCodeAndFeaturesText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeAndFeaturesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationEnablerPageTitleText() As String
            Get
                Return ResourceManager.GetString("StationEnablerPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationInfoPageTitleText() As String
            Get
                Return ResourceManager.GetString("StationInfoPageTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationSettingsCouldNotBeSavedColonErrorText() As String
            Get
                Return ResourceManager.GetString("StationSettingsCouldNotBeSavedColonErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestingDatabaseConnectionText() As String
            Get
                Return ResourceManager.GetString("TestingDatabaseConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestReadingInformationFromM1DatabsaeText() As String
            Get
                Return ResourceManager.GetString("TestReadingInformationFromM1DatabsaeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestSQLConnectionSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("TestSQLConnectionSettingsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheseOptionsCreateDefaultCategoryAttributesNamesText() As String
            Get
                Return ResourceManager.GetString("TheseOptionsCreateDefaultCategoryAttributesNamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWillImportYourDataLocationsAndSoundCardSettingsFromMyriadV4Text() As String
            Get
                Return ResourceManager.GetString("ThisWillImportYourDataLocationsAndSoundCardSettingsFromMyriadV4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseDatabaseAndMediaFileStorageOnThisPCIdealToEvaluateMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("UseDatabaseAndMediaFileStorageOnThisPCIdealToEvaluateMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseDatabaseAndMediaFileStorageOnThisPCIdealToEvaluateMyriadSchedule() As String
            Get
                Return ResourceManager.GetString("UseDatabaseAndMediaFileStorageOnThisPCIdealToEvaluateMyriadSchedule", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserAccountSettingsColonText() As String
            Get
                Return ResourceManager.GetString("UserAccountSettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseWith3rdPartyPlayoutAutomationSystemsText() As String
            Get
                Return ResourceManager.GetString("UseWith3rdPartyPlayoutAutomationSystemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseWithMyriadPlayoutV6Text() As String
            Get
                Return ResourceManager.GetString("UseWithMyriadPlayoutV6Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueGbTotalSizeText() As String
            Get
                Return ResourceManager.GetString("ValueGbTotalSizeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueIsNowBeingConfiguredText() As String
            Get
                Return ResourceManager.GetString("ValueIsNowBeingConfiguredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueNeedsToKnowLittleAboutYourStationText() As String
            Get
                Return ResourceManager.GetString("ValueNeedsToKnowLittleAboutYourStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueSetupWizardText() As String
            Get
                Return ResourceManager.GetString("ValueSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WelcomeToTheValueSetupWizardText() As String
            Get
                Return ResourceManager.GetString("WelcomeToTheValueSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsYourStationCallSignLettersExampleQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIsYourStationCallSignLettersExampleQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsYourStationTagLineQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIsYourStationTagLineQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhichDatabaseDoYouWantToUseQuestionText() As String
            Get
                Return ResourceManager.GetString("WhichDatabaseDoYouWantToUseQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WillThisBeTheOnlyComputerEverOnOnAirQuestionText() As String
            Get
                Return ResourceManager.GetString("WillThisBeTheOnlyComputerEverOnOnAirQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WillThisComputerEverBeOnAirQuestionText() As String
            Get
                Return ResourceManager.GetString("WillThisComputerEverBeOnAirQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouHaveNotSelectedADatabaseText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSelectedADatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustChooseTheFileLocationForYourMyriadDataFilesText() As String
            Get
                Return ResourceManager.GetString("YouMustChooseTheFileLocationForYourMyriadDataFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustChooseWhichDriveToStoreYourMyriadFilesOnText() As String
            Get
                Return ResourceManager.GetString("YouMustChooseWhichDriveToStoreYourMyriadFilesOnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterFolderToExportYourScheduledLogfilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterFolderToExportYourScheduledLogfilesToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterTheFileLocationToStoreYourMyriadFilesInText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterTheFileLocationToStoreYourMyriadFilesInText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YourSettingsHaveBeenImportedReviewTheseCompleteSetupWizardText() As String
            Get
                Return ResourceManager.GetString("YourSettingsHaveBeenImportedReviewTheseCompleteSetupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouShouldNotImportMyriadV4FileLocationsBecauseV4AndV6ShouldNotStoreFilesInSameFolderText() As String
            Get
                Return ResourceManager.GetString("YouShouldNotImportMyriadV4FileLocationsBecauseV4AndV6ShouldNotStoreFilesInSameFolderT" &
                        "ext", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Connecting to garno bex....
        '''</summary>
        Public Shared ReadOnly Property ConnectingToGarnoBexEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToGarnoBexEllipsisText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you know the garno bex API key for this station question.
        '''</summary>
        Public Shared ReadOnly Property DoYouKnowTheGarnoBexAPIKeyForThisStationQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouKnowTheGarnoBexAPIKeyForThisStationQuestionText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Login to garno bex.
        '''</summary>
        Public Shared ReadOnly Property LoginToGarnoBexText() As String
            Get
                Return ResourceManager.GetString("LoginToGarnoBexText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
