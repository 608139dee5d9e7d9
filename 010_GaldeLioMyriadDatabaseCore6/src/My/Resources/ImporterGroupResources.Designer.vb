Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ImporterGroupResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.ImporterGroupResources", GetType(ImporterGroupResources).Assembly)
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
        
        Public Shared ReadOnly Property AddAttributeTooltip() As String
            Get
                Return ResourceManager.GetString("AddAttributeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewImporterGroupAdvancedText() As String
            Get
                Return ResourceManager.GetString("AddNewImporterGroupAdvancedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddNewImporterGroupText() As String
            Get
                Return ResourceManager.GetString("AddNewImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportDeleteTheSourceFileText() As String
            Get
                Return ResourceManager.GetString("AfterImportDeleteTheSourceFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AfterImportingColonText() As String
            Get
                Return ResourceManager.GetString("AfterImportingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowTheItemToBeConsideredByMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("AllowTheItemToBeConsideredByMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowThisItemToBeTimeStretchedIfNeededOnlyAppliesToSongsAndBasicMediaItemsText() As String
            Get
                Return ResourceManager.GetString("AllowThisItemToBeTimeStretchedIfNeededOnlyAppliesToSongsAndBasicMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AndSetTheBackgroundColourToColonText() As String
            Get
                Return ResourceManager.GetString("AndSetTheBackgroundColourToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnErrorOccurredProcessingNewFilesColon0Text() As String
            Get
                Return ResourceManager.GetString("AnErrorOccurredProcessingNewFilesColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnFTPServerText() As String
            Get
                Return ResourceManager.GetString("AnFTPServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyFileThatMatchesTheOptionsBelowText() As String
            Get
                Return ResourceManager.GetString("AnyFileThatMatchesTheOptionsBelowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToClearTheListOfDownloadedItemsThisWillResultInAllFilesInTheSourceBeingReImportedIfTheyMatchTheCriteriaText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClearTheListOfDownloadedItemsThisWillResultInAllFilesInTheSourceBei" &
                        "ngReImportedIfTheyMatchTheCriteriaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ASingleSpecificFileColonText() As String
            Get
                Return ResourceManager.GetString("ASingleSpecificFileColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ASingleSpecifiedMediaIDColonText() As String
            Get
                Return ResourceManager.GetString("ASingleSpecifiedMediaIDColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AtTheEndText() As String
            Get
                Return ResourceManager.GetString("AtTheEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AtTheStartText() As String
            Get
                Return ResourceManager.GetString("AtTheStartText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterFeatureIsNotEnabledInfo1Text() As String
            Get
                Return ResourceManager.GetString("AutoImporterFeatureIsNotEnabledInfo1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterFeatureIsNotEnabledInfo2Text() As String
            Get
                Return ResourceManager.GetString("AutoImporterFeatureIsNotEnabledInfo2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterFeatureIsNotEnabledInfo3Text() As String
            Get
                Return ResourceManager.GetString("AutoImporterFeatureIsNotEnabledInfo3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterGroupsChangedReloadingSettingsText() As String
            Get
                Return ResourceManager.GetString("AutoImporterGroupsChangedReloadingSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterGroupSettingsText() As String
            Get
                Return ResourceManager.GetString("AutoImporterGroupSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportFailedNotificationLongText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportFailedNotificationLongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportFailedNotificationSimpleText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportFailedNotificationSimpleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportRetryableNotificationLongText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportRetryableNotificationLongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportRetryableNotificationSimpleText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportRetryableNotificationSimpleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportSuccessNotificationLongText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportSuccessNotificationLongText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterImportSuccessNotificationSimpleText() As String
            Get
                Return ResourceManager.GetString("AutoImporterImportSuccessNotificationSimpleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterIsRunningTaskbarText() As String
            Get
                Return ResourceManager.GetString("AutoImporterIsRunningTaskbarText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoImporterNotEnabledInAnyStationEnablersForThisDatabaseText() As String
            Get
                Return ResourceManager.GetString("AutoImporterNotEnabledInAnyStationEnablersForThisDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticAutoTopColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticAutoTopColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AWebsiteOrOtherHTTPOrHTTPSStyleURLText() As String
            Get
                Return ResourceManager.GetString("AWebsiteOrOtherHTTPOrHTTPSStyleURLText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasicOverridesText() As String
            Get
                Return ResourceManager.GetString("BasicOverridesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImport0IntoMedia1CurrentMediaInUseLockedByAnApplicationText() As String
            Get
                Return ResourceManager.GetString("CannotImport0IntoMedia1CurrentMediaInUseLockedByAnApplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImport0IntoMediaId1AutoimporterDoesNotHaveDirectoryPermissionsToEditThatDestinationMediaText() As String
            Get
                Return ResourceManager.GetString("CannotImport0IntoMediaId1AutoimporterDoesNotHaveDirectoryPermissionsToEditThatDestinati" &
                        "onMediaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImportCsvFilesEG0InUseDatabaseRangesModeText() As String
            Get
                Return ResourceManager.GetString("CannotImportCsvFilesEG0InUseDatabaseRangesModeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotOverwriteExistingMediaItem0ResolvedByExtRefLookupWithFile1MediaIdNotInAllowedRangeText() As String
            Get
                Return ResourceManager.GetString("CannotOverwriteExistingMediaItem0ResolvedByExtRefLookupWithFile1MediaIdNotInAllowedRang" &
                        "eText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotUnderstandDestinationFolderValueText() As String
            Get
                Return ResourceManager.GetString("CannotUnderstandDestinationFolderValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotUnderstandSourceFolderValueText() As String
            Get
                Return ResourceManager.GetString("CannotUnderstandSourceFolderValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanOnlyReplicateAutoImporterGroupsViaRESProfileConnectionsNotSupportedText() As String
            Get
                Return ResourceManager.GetString("CanOnlyReplicateAutoImporterGroupsViaRESProfileConnectionsNotSupportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangeWhichMyriadDatabaseAutoImporterIsUsingPromptText() As String
            Get
                Return ResourceManager.GetString("ChangeWhichMyriadDatabaseAutoImporterIsUsingPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CharactersOfTheFilenameText() As String
            Get
                Return ResourceManager.GetString("CharactersOfTheFilenameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckForNewFilesColonText() As String
            Get
                Return ResourceManager.GetString("CheckForNewFilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckNowTooltip() As String
            Get
                Return ResourceManager.GetString("CheckNowTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearDropboxCredentialsText() As String
            Get
                Return ResourceManager.GetString("ClearDropboxCredentialsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearOneDriveCredentialsText() As String
            Get
                Return ResourceManager.GetString("ClearOneDriveCredentialsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearTheArchiveFlagText() As String
            Get
                Return ResourceManager.GetString("ClearTheArchiveFlagText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClearTheListOfDownloadedPodcastEpisodesText() As String
            Get
                Return ResourceManager.GetString("ClearTheListOfDownloadedPodcastEpisodesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CollapseAllImportersText() As String
            Get
                Return ResourceManager.GetString("CollapseAllImportersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotImport0IntoMedia1Because2Text() As String
            Get
                Return ResourceManager.GetString("CouldNotImport0IntoMedia1Because2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotImportNewAudioFileBecause0FileMovedToFailedSubfolderText() As String
            Get
                Return ResourceManager.GetString("CouldNotImportNewAudioFileBecause0FileMovedToFailedSubfolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotParseFtpLocationValueText() As String
            Get
                Return ResourceManager.GetString("CouldNotParseFtpLocationValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldntDeleteExistingMedia0WillRetryText() As String
            Get
                Return ResourceManager.GetString("CouldntDeleteExistingMedia0WillRetryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldntFindSpecificMediaId0AtStartOfFilename1Text() As String
            Get
                Return ResourceManager.GetString("CouldntFindSpecificMediaId0AtStartOfFilename1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldntFindValidMediaIdAtStartFilename0Text() As String
            Get
                Return ResourceManager.GetString("CouldntFindValidMediaIdAtStartFilename0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateImporterGroupText() As String
            Get
                Return ResourceManager.GetString("CreateImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingSqlCommandToReadImporterGroupFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadImporterGroupFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CSVFileImportColonText() As String
            Get
                Return ResourceManager.GetString("CSVFileImportColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CurrentTaskColonText() As String
            Get
                Return ResourceManager.GetString("CurrentTaskColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DaysWithCommaText() As String
            Get
                Return ResourceManager.GetString("DaysWithCommaText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultGlobalRulesSetCannotBeFoundInAutotrackDatabaseSoClockRulesCannotBeImportedText() As String
            Get
                Return ResourceManager.GetString("DefaultGlobalRulesSetCannotBeFoundInAutotrackDatabaseSoClockRulesCannotBeImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteImporterGroupPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteImporterGroupPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteImporterGroupText() As String
            Get
                Return ResourceManager.GetString("DeleteImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteTheSourceFileText() As String
            Get
                Return ResourceManager.GetString("DeleteTheSourceFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingExistingMediaId0Text() As String
            Get
                Return ResourceManager.GetString("DeletingExistingMediaId0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingGroupText() As String
            Get
                Return ResourceManager.GetString("DeletingGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("DeletingImporterGroupValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeliveredFile0To1Text() As String
            Get
                Return ResourceManager.GetString("DeliveredFile0To1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationFolderCannotBeSameAsSourceFolderText() As String
            Get
                Return ResourceManager.GetString("DestinationFolderCannotBeSameAsSourceFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationFolderCannotBeSubFolderSourceFolderOptionToIncludeSubdirectoriesTurnedOnText() As String
            Get
                Return ResourceManager.GetString("DestinationFolderCannotBeSubFolderSourceFolderOptionToIncludeSubdirectoriesTurnedOnText" &
                        "", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationItemTypeColonText() As String
            Get
                Return ResourceManager.GetString("DestinationItemTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DestinationMediaColonText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingTheSaveAsDialogWindowToExportTheAutoImporterConfigErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheSaveAsDialogWindowToExportTheAutoImporterConfigErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotImportAnyExistingAttributeInfoFromTheSourceFileText() As String
            Get
                Return ResourceManager.GetString("DoNotImportAnyExistingAttributeInfoFromTheSourceFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DownloadImporterGroupsFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("DownloadImporterGroupsFromRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoYouWantToExportLoginNameAndPasswordPromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToExportLoginNameAndPasswordPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoYouWantToExportWebServiceAccountDetailsPromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToExportWebServiceAccountDetailsPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DropboxConnectedText() As String
            Get
                Return ResourceManager.GetString("DropboxConnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DuplicateImporterGroupText() As String
            Get
                Return ResourceManager.GetString("DuplicateImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditImporterGroupText() As String
            Get
                Return ResourceManager.GetString("EditImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditSelectedAttributeTooltip() As String
            Get
                Return ResourceManager.GetString("EditSelectedAttributeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExampleMediaFileImportGroupText() As String
            Get
                Return ResourceManager.GetString("ExampleMediaFileImportGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExampleTransportFileImporterGroupText() As String
            Get
                Return ResourceManager.GetString("ExampleTransportFileImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExpandAllAutoImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("ExpandAllAutoImporterGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportAutoImporterConfigurationFileText() As String
            Get
                Return ResourceManager.GetString("ExportAutoImporterConfigurationFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportAutoImporterGroupText() As String
            Get
                Return ResourceManager.GetString("ExportAutoImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportImporterGroupToSettingsFileText() As String
            Get
                Return ResourceManager.GetString("ExportImporterGroupToSettingsFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportingImporterGroupSetingsToFile0ErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingImporterGroupSetingsToFile0ErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedAzureAutoImporterSettingsDoesNotContainValidDataText() As String
            Get
                Return ResourceManager.GetString("FailedAzureAutoImporterSettingsDoesNotContainValidDataText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedImporting0IntoMediaId1Colon2Text() As String
            Get
                Return ResourceManager.GetString("FailedImporting0IntoMediaId1Colon2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToReadCsvFile01Text() As String
            Get
                Return ResourceManager.GetString("FailedToReadCsvFile01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property File0InCsvFile1NotFoundText() As String
            Get
                Return ResourceManager.GetString("File0InCsvFile1NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilenameExtensionsColonText() As String
            Get
                Return ResourceManager.GetString("FilenameExtensionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilesInADropboxFolderText() As String
            Get
                Return ResourceManager.GetString("FilesInADropboxFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FilesInAOneDriveFolderText() As String
            Get
                Return ResourceManager.GetString("FilesInAOneDriveFolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForceTheMediaItemTypeToMatchTheDestinationTypeAboveText() As String
            Get
                Return ResourceManager.GetString("ForceTheMediaItemTypeToMatchTheDestinationTypeAboveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FoundEnabledImporterGroupsColonText() As String
            Get
                Return ResourceManager.GetString("FoundEnabledImporterGroupsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingDatabaseConnectionToDeleteImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("GettingDatabaseConnectionToDeleteImporterGroupValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingDatabaseConnectionToUpdateLastCheckedDateForImporterGroupText() As String
            Get
                Return ResourceManager.GetString("GettingDatabaseConnectionToUpdateLastCheckedDateForImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingDatabaseConnectionToUpdateLastImportedDateMediaidForImporterGroupText() As String
            Get
                Return ResourceManager.GetString("GettingDatabaseConnectionToUpdateLastImportedDateMediaidForImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupByDestinationMediaItemTypeText() As String
            Get
                Return ResourceManager.GetString("GroupByDestinationMediaItemTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupNameColonText() As String
            Get
                Return ResourceManager.GetString("GroupNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupNameDuplicateParenthesesText() As String
            Get
                Return ResourceManager.GetString("GroupNameDuplicateParenthesesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupNotFoundInDatabaseMayHaveBeenDeletedErrorText() As String
            Get
                Return ResourceManager.GetString("GroupNotFoundInDatabaseMayHaveBeenDeletedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GroupOrSettingsEmptyText() As String
            Get
                Return ResourceManager.GetString("GroupOrSettingsEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HhMmSsAfterImportText() As String
            Get
                Return ResourceManager.GetString("HhMmSsAfterImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HourlyAt0PastHourText() As String
            Get
                Return ResourceManager.GetString("HourlyAt0PastHourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IfAFileIsSuccessfullyImportedDuringThisTimeNoFurtherChecksWillOccurUntilTheNextPeriodText() As String
            Get
                Return ResourceManager.GetString("IfAFileIsSuccessfullyImportedDuringThisTimeNoFurtherChecksWillOccurUntilTheNextPeriodTe" &
                        "xt", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IfTheFileWillNeverImportMoveItToTheFailedSubDirectoryText() As String
            Get
                Return ResourceManager.GetString("IfTheFileWillNeverImportMoveItToTheFailedSubDirectoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IgnoreTheDatabaseAutoTopSettingText() As String
            Get
                Return ResourceManager.GetString("IgnoreTheDatabaseAutoTopSettingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IgnoreTheFirstColonText() As String
            Get
                Return ResourceManager.GetString("IgnoreTheFirstColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportAutoimporterGroupText() As String
            Get
                Return ResourceManager.GetString("ImportAutoimporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Imported0Into1Text() As String
            Get
                Return ResourceManager.GetString("Imported0Into1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupControlText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupCsvMoreInfoText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupCsvMoreInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupManagementText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupNotFoundErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupsMenuText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupStillActiveDefinitelyDeletePromptText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupStillActiveDefinitelyDeletePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImporterGroupWizardText() As String
            Get
                Return ResourceManager.GetString("ImporterGroupWizardText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportHistoryText() As String
            Get
                Return ResourceManager.GetString("ImportHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportImporterGroupFromSettingsFileText() As String
            Get
                Return ResourceManager.GetString("ImportImporterGroupFromSettingsFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingImporterGroupSetingsToFile0ErrorText() As String
            Get
                Return ResourceManager.GetString("ImportingImporterGroupSetingsToFile0ErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingImporterGroupSettingsFromFile0ErrorText() As String
            Get
                Return ResourceManager.GetString("ImportingImporterGroupSettingsFromFile0ErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidGroupReferenceErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidGroupReferenceErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemTypeCategorisationText() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategorisationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastImportedColonText() As String
            Get
                Return ResourceManager.GetString("LastImportedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LatestEpisodeFromAPodcastFeedText() As String
            Get
                Return ResourceManager.GetString("LatestEpisodeFromAPodcastFeedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoadedAutoimporterSettingsFromColonText() As String
            Get
                Return ResourceManager.GetString("LoadedAutoimporterSettingsFromColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocalOrNetworkFileLocationText() As String
            Get
                Return ResourceManager.GetString("LocalOrNetworkFileLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginToOneDriveText() As String
            Get
                Return ResourceManager.GetString("LoginToOneDriveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MayNeedToRestartTheAutoImporterText() As String
            Get
                Return ResourceManager.GetString("MayNeedToRestartTheAutoImporterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaId0InCsvFile1DoesNotMatchMediaId2Text() As String
            Get
                Return ResourceManager.GetString("MediaId0InCsvFile1DoesNotMatchMediaId2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaId0InCsvFile1NotInMediaRange2To3Text() As String
            Get
                Return ResourceManager.GetString("MediaId0InCsvFile1NotInMediaRange2To3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaItemOverwriteCriteriaColonText() As String
            Get
                Return ResourceManager.GetString("MediaItemOverwriteCriteriaColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MediaSourcePathForSourceTypeValueCannotStartWithValueText() As String
            Get
                Return ResourceManager.GetString("MediaSourcePathForSourceTypeValueCannotStartWithValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Moved0To1Failed2Text() As String
            Get
                Return ResourceManager.GetString("Moved0To1Failed2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Moved0To1OkText() As String
            Get
                Return ResourceManager.GetString("Moved0To1OkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyGroupText() As String
            Get
                Return ResourceManager.GetString("MyGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAdvertScheduleOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadAdvertScheduleOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAutoImporterWindowTitleText() As String
            Get
                Return ResourceManager.GetString("MyriadAutoImporterWindowTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeedToRestartAutoImporterToChooseDatabaseText() As String
            Get
                Return ResourceManager.GetString("NeedToRestartAutoImporterToChooseDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewMediaDurationColon0Text() As String
            Get
                Return ResourceManager.GetString("NewMediaDurationColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoImporterGroupInformationSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoImporterGroupInformationSuppliedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoMoreStorageSpaceAvailableSoImporterHasBeenStoppedText() As String
            Get
                Return ResourceManager.GetString("NoMoreStorageSpaceAvailableSoImporterHasBeenStoppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoOptionsNeededText() As String
            Get
                Return ResourceManager.GetString("NoOptionsNeededText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoRangesDefinedInDatabaseFor0ItemsText() As String
            Get
                Return ResourceManager.GetString("NoRangesDefinedInDatabaseFor0ItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteEnablingThisOptionWillLockTheDestinationMediaTypeText() As String
            Get
                Return ResourceManager.GetString("NoteEnablingThisOptionWillLockTheDestinationMediaTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteToEnableSchedulingOptionsTurnOnItemTypeOnSourceTabSelectSongLinkOrAdvertSpotText() As String
            Get
                Return ResourceManager.GetString("NoteToEnableSchedulingOptionsTurnOnItemTypeOnSourceTabSelectSongLinkOrAdvertSpotText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoWritePermissionToThatMediaFileMovedToFailedSubfolderText() As String
            Get
                Return ResourceManager.GetString("NoWritePermissionToThatMediaFileMovedToFailedSubfolderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnceDayAtText() As String
            Get
                Return ResourceManager.GetString("OnceDayAtText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OneDriveConnectedText() As String
            Get
                Return ResourceManager.GetString("OneDriveConnectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyFilesThatContainAValidMediaIDNumberColonText() As String
            Get
                Return ResourceManager.GetString("OnlyFilesThatContainAValidMediaIDNumberColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyRunThisGroupOnThisPcColonText() As String
            Get
                Return ResourceManager.GetString("OnlyRunThisGroupOnThisPcColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadImporterGroupText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenMyriadMediaAutoImporterTaskbarMenuText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadMediaAutoImporterTaskbarMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverrideInformationOnNewImportsColonText() As String
            Get
                Return ResourceManager.GetString("OverrideInformationOnNewImportsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverwriteTheItemIfItAlreadyExistsText() As String
            Get
                Return ResourceManager.GetString("OverwriteTheItemIfItAlreadyExistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverwriteTheNextMediaItemInTheRangeWithLoopRoundText() As String
            Get
                Return ResourceManager.GetString("OverwriteTheNextMediaItemInTheRangeWithLoopRoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayAsSweeperText() As String
            Get
                Return ResourceManager.GetString("PlayAsSweeperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreCreatePreviewFilesForRemoteUsersText() As String
            Get
                Return ResourceManager.GetString("PreCreatePreviewFilesForRemoteUsersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreparingTheSettingsToBeEditedErrorText() As String
            Get
                Return ResourceManager.GetString("PreparingTheSettingsToBeEditedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreventTheItemBeingConsideredByMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("PreventTheItemBeingConsideredByMyriadScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProblemWhileSendingNotificationsColon0Text() As String
            Get
                Return ResourceManager.GetString("ProblemWhileSendingNotificationsColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingGlobalRulesFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingGlobalRulesFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingImporterGroupFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingImporterGroupFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingLocalImporterGroupsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLocalImporterGroupsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingRemoteImporterGroupsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingRemoteImporterGroupsEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingSettingsFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromFileValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveSelectedAttributeTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveSelectedAttributeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReplicateImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("ReplicateImporterGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequiresTheDestinationToUseASpecificMediaRangeText() As String
            Get
                Return ResourceManager.GetString("RequiresTheDestinationToUseASpecificMediaRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RESMustBeRunningV671OrHigherToEnableAutoImporterReplicationText() As String
            Get
                Return ResourceManager.GetString("RESMustBeRunningV671OrHigherToEnableAutoImporterReplicationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RetrievingFile0EllipsisText() As String
            Get
                Return ResourceManager.GetString("RetrievingFile0EllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingTheImporterGroupErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheImporterGroupErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingOverridesText() As String
            Get
                Return ResourceManager.GetString("SchedulingOverridesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetAttributesColonText() As String
            Get
                Return ResourceManager.GetString("SetAttributesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheDeleteAfterDateToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheDeleteAfterDateToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheEndDateToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheEndDateToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheExternalReferenceToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheExternalReferenceToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheExtroToBeThisBackFromTheEndColonText() As String
            Get
                Return ResourceManager.GetString("SetTheExtroToBeThisBackFromTheEndColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheExtroToThisExactTimeColonText() As String
            Get
                Return ResourceManager.GetString("SetTheExtroToThisExactTimeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheFirstArtistToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheFirstArtistToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheIntroEndToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheIntroEndToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheIntroStartToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheIntroStartToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheItemDescriptionToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheItemDescriptionToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheItemsEndingTypeToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheItemsEndingTypeToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheItemsPlayAsSweeperToText() As String
            Get
                Return ResourceManager.GetString("SetTheItemsPlayAsSweeperToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheItemsTextColourToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheItemsTextColourToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SetTheItemTitleToColonText() As String
            Get
                Return ResourceManager.GetString("SetTheItemTitleToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingTheExtroColonText() As String
            Get
                Return ResourceManager.GetString("SettingTheExtroColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShuttingDownImporterEngineText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownImporterEngineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SkippingAutoimporterAsPerCommandLineRequestText() As String
            Get
                Return ResourceManager.GetString("SkippingAutoimporterAsPerCommandLineRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SomeNotificationsFailedToSendColonMultilineText() As String
            Get
                Return ResourceManager.GetString("SomeNotificationsFailedToSendColonMultilineText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SortImporterGroupsAlphabeticallyText() As String
            Get
                Return ResourceManager.GetString("SortImporterGroupsAlphabeticallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceFilenameColonText() As String
            Get
                Return ResourceManager.GetString("SourceFilenameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SpecificMediaRangeColonText() As String
            Get
                Return ResourceManager.GetString("SpecificMediaRangeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SslPolicyError0WhenCheckingLocation1Text() As String
            Get
                Return ResourceManager.GetString("SslPolicyError0WhenCheckingLocation1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartAllImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("StartAllImporterGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopAllImporterGroupsText() As String
            Get
                Return ResourceManager.GetString("StopAllImporterGroupsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopOnSuccessUntilTheNextPeriodText() As String
            Get
                Return ResourceManager.GetString("StopOnSuccessUntilTheNextPeriodText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StorageSpaceNowAvailableSoImporterHasResumedText() As String
            Get
                Return ResourceManager.GetString("StorageSpaceNowAvailableSoImporterHasResumedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StripNonNumericCharactersEGABC1234Becomes1234Text() As String
            Get
                Return ResourceManager.GetString("StripNonNumericCharactersEGABC1234Becomes1234Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessfullyDownloadedAutoimportersettingsText() As String
            Get
                Return ResourceManager.GetString("SuccessfullyDownloadedAutoimportersettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TakeNoActionText() As String
            Get
                Return ResourceManager.GetString("TakeNoActionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property telerik_RadMenuItem_Header() As String
            Get
                Return ResourceManager.GetString("telerik:RadMenuItem.Header", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThatAttributeIsAlreadyBeingSetForItemsImportedViaThisImporterGroupText() As String
            Get
                Return ResourceManager.GetString("ThatAttributeIsAlreadyBeingSetForItemsImportedViaThisImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheFileWasEmptyText() As String
            Get
                Return ResourceManager.GetString("TheFileWasEmptyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheLatestNewsFromRadioNewsHubText() As String
            Get
                Return ResourceManager.GetString("TheLatestNewsFromRadioNewsHubText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheListOfDownloadedItemsHasBeenClearedAndAllItemsWillBeReconsideredForDownloadText() As String
            Get
                Return ResourceManager.GetString("TheListOfDownloadedItemsHasBeenClearedAndAllItemsWillBeReconsideredForDownloadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThisWizardWillWalkYouThroughCreatingANewAutoImporterGroupText() As String
            Get
                Return ResourceManager.GetString("ThisWizardWillWalkYouThroughCreatingANewAutoImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeStretchingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("TimeStretchingOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToGetTheMediaIDText() As String
            Get
                Return ResourceManager.GetString("ToGetTheMediaIDText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingLastCheckedDateForImporterGroupReferenceText() As String
            Get
                Return ResourceManager.GetString("UpdatingLastCheckedDateForImporterGroupReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdatingLastImportedDateMediaidForImporterGroupReferenceText() As String
            Get
                Return ResourceManager.GetString("UpdatingLastImportedDateMediaidForImporterGroupReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UploadImporterGroupsToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("UploadImporterGroupsToRemoteStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseSettingsFromExistingItemTransportFileIfAvailableDefaultToPreventText() As String
            Get
                Return ResourceManager.GetString("UseSettingsFromExistingItemTransportFileIfAvailableDefaultToPreventText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseTheDatabaseRangesForTheItemTypeAboveText() As String
            Get
                Return ResourceManager.GetString("UseTheDatabaseRangesForTheItemTypeAboveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseTheDatabaseSettingsToDetermineTheExtroText() As String
            Get
                Return ResourceManager.GetString("UseTheDatabaseSettingsToDetermineTheExtroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseTheExternalReferenceToLookForOlderImportsOfThisFileToReplaceText() As String
            Get
                Return ResourceManager.GetString("UseTheExternalReferenceToLookForOlderImportsOfThisFileToReplaceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValidatingTheImporterGroupText() As String
            Get
                Return ResourceManager.GetString("ValidatingTheImporterGroupText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueImporterGroupsWereDownloadedFromRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("ValueImporterGroupsWereDownloadedFromRemoteSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueImporterGroupsWereUploadedToRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("ValueImporterGroupsWereUploadedToRemoteSystemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueInto1Text() As String
            Get
                Return ResourceManager.GetString("ValueInto1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueNotAValidLocationText() As String
            Get
                Return ResourceManager.GetString("ValueNotAValidLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueNotAValidValueLocationText() As String
            Get
                Return ResourceManager.GetString("ValueNotAValidValueLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WarningImporterFailedToStartValueText() As String
            Get
                Return ResourceManager.GetString("WarningImporterFailedToStartValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WarningImporterSourcePathValueCouldNotBeCheckedCreatedText() As String
            Get
                Return ResourceManager.GetString("WarningImporterSourcePathValueCouldNotBeCheckedCreatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatDoYouWantToCallThisImporterGroupQuestion() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisImporterGroupQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsTheFullURLForTheItemYouWantToDownloadQuestion() As String
            Get
                Return ResourceManager.GetString("WhatIsTheFullURLForTheItemYouWantToDownloadQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsTheFullURLForThePodcastFeedYouWantToCheckForNewItemsQuestion() As String
            Get
                Return ResourceManager.GetString("WhatIsTheFullURLForThePodcastFeedYouWantToCheckForNewItemsQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsTheLocalOrNetworkFileLocationForTheFilesQuestion() As String
            Get
                Return ResourceManager.GetString("WhatIsTheLocalOrNetworkFileLocationForTheFilesQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsTheServerNameAndBasePathOfTheFTPServerYouWantDownloadFromQuestion() As String
            Get
                Return ResourceManager.GetString("WhatIsTheServerNameAndBasePathOfTheFTPServerYouWantDownloadFromQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatPasswordToLoginToRemoteLocationQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatPasswordToLoginToRemoteLocationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatToImportColonText() As String
            Get
                Return ResourceManager.GetString("WhatToImportColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatUsernameToLoginToRemoteLocationQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatUsernameToLoginToRemoteLocationQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenImportingAdvertsRemoveAnyRequestedPlayInfoForMyriadAdvertSchedulerText() As String
            Get
                Return ResourceManager.GetString("WhenImportingAdvertsRemoveAnyRequestedPlayInfoForMyriadAdvertSchedulerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenImportingTransportFilesColonText() As String
            Get
                Return ResourceManager.GetString("WhenImportingTransportFilesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenReplacingAnItemKeepTheSchedulingInfoText() As String
            Get
                Return ResourceManager.GetString("WhenReplacingAnItemKeepTheSchedulingInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenReplacingKeepTheExistingTitleFirstArtistCategorisationYearImagesAndStartEndDeleteDatesText() As String
            Get
                Return ResourceManager.GetString("WhenReplacingKeepTheExistingTitleFirstArtistCategorisationYearImagesAndStartEndDeleteDat" &
                        "esText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhenTheImporterReachesTheEndOfTheRangeItWillStartBackAtTheBeginningOfTheRangeAgainText() As String
            Get
                Return ResourceManager.GetString("WhenTheImporterReachesTheEndOfTheRangeItWillStartBackAtTheBeginningOfTheRangeAgainText" &
                        "", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhereWillTheItemsBeImportedFromQuestion() As String
            Get
                Return ResourceManager.GetString("WhereWillTheItemsBeImportedFromQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhichDropboxFolderDoYouWantToCheckForNewItemsQuestion() As String
            Get
                Return ResourceManager.GetString("WhichDropboxFolderDoYouWantToCheckForNewItemsQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhichOneDriveFolderDoYouWantToCheckForNewItemsQuestion() As String
            Get
                Return ResourceManager.GetString("WhichOneDriveFolderDoYouWantToCheckForNewItemsQuestion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WritingImporterGroupToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingImporterGroupToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WritingImporterGroupValueText() As String
            Get
                Return ResourceManager.GetString("WritingImporterGroupValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouCannotSetEndDateToBeAfterDeleteAfterDateText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetEndDateToBeAfterDeleteAfterDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouCannotSetOverrideIntroStartToBeAfterThanIntroEndText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetOverrideIntroStartToBeAfterThanIntroEndText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouCannotSetOverrideIntroStartToBeAfterTheExtroText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetOverrideIntroStartToBeAfterTheExtroText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterAnAmountTimeAfterImportToSetDeleteAfterDateToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAnAmountTimeAfterImportToSetDeleteAfterDateToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterAnAmountTimeAfterImportToSetEndDateToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAnAmountTimeAfterImportToSetEndDateToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterDropboxFolderToDownloadImportFilesFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterDropboxFolderToDownloadImportFilesFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterFolderThatYouWantToWatchForNewFilesToImportText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterFolderThatYouWantToWatchForNewFilesToImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterFolderToDownloadFilesIntoText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterFolderToDownloadFilesIntoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterFtpLocationToDownloadImportFileFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterFtpLocationToDownloadImportFileFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterOnedriveFolderToDownloadImportFilesFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterOnedriveFolderToDownloadImportFilesFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterOverrideExternalReferenceToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterOverrideExternalReferenceToUseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterOverrideFirstArtistNameToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterOverrideFirstArtistNameToUseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterOverrideItemDescriptionToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterOverrideItemDescriptionToUseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterOverrideItemTitleToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterOverrideItemTitleToUseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterUrlToDownloadImportFileFromText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterUrlToDownloadImportFileFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSetHowOftenToCheckForNewFilesMinimumEvery5SecondsText() As String
            Get
                Return ResourceManager.GetString("YouMustSetHowOftenToCheckForNewFilesMinimumEvery5SecondsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSpecifyValidMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyValidMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSpecifyValidRangeEndMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyValidRangeEndMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSpecifyValidRangeStartMediaIdFrom1ToValueText() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyValidRangeStartMediaIdFrom1ToValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouNeedToGiveThisGroupNameBeforeYouCanSaveText() As String
            Get
                Return ResourceManager.GetString("YouNeedToGiveThisGroupNameBeforeYouCanSaveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouNeedToSaveThisImporterGroupFirstText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSaveThisImporterGroupFirstText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouNeedToSpecifyFilenameToCheckForEGNewsMp3Text() As String
            Get
                Return ResourceManager.GetString("YouNeedToSpecifyFilenameToCheckForEGNewsMp3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouNeedToSpecifyOneOrMoreFilenameExtensionsEGWavMp3Text() As String
            Get
                Return ResourceManager.GetString("YouNeedToSpecifyOneOrMoreFilenameExtensionsEGWavMp3Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YourStartMediaRangeIdMustBeLowerThanYourEndMediaRangeIdText() As String
            Get
                Return ResourceManager.GetString("YourStartMediaRangeIdMustBeLowerThanYourEndMediaRangeIdText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
