Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class BackupResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.BackupResources", GetType(BackupResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property ABrowserWillNowOpenAtTheOneDriveSignInPageOnceSignInIsCompleteReturnToThisApplicationText() As String
            Get
                Return ResourceManager.GetString("ABrowserWillNowOpenAtTheOneDriveSignInPageOnceSignInIsCompleteReturnToThisAp" &
                        "plicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AccessingValueErrorText() As String
            Get
                Return ResourceManager.GetString("AccessingValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddABackupDestinationTooltip() As String
            Get
                Return ResourceManager.GetString("AddABackupDestinationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddFileSystemInfo1Text() As String
            Get
                Return ResourceManager.GetString("AddFileSystemInfo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddFileSystemInfo2Text() As String
            Get
                Return ResourceManager.GetString("AddFileSystemInfo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddFileSystemInfo3Text() As String
            Get
                Return ResourceManager.GetString("AddFileSystemInfo3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddFileSystemInfo4Text() As String
            Get
                Return ResourceManager.GetString("AddFileSystemInfo4Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AndValueOtherErrorsText() As String
            Get
                Return ResourceManager.GetString("AndValueOtherErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToCloseBackupNoBackingUpWillOccurPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCloseBackupNoBackingUpWillOccurPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AuthenticatedButCouldNotBeSavedToTheMyriadPlayoutBackupSettingsErrorColonText() As String
            Get
                Return ResourceManager.GetString("AuthenticatedButCouldNotBeSavedToTheMyriadPlayoutBackupSettingsErrorColonText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AuthenticatedValueText() As String
            Get
                Return ResourceManager.GetString("AuthenticatedValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AuthenticatingDropboxAccessOKText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingDropboxAccessOKText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AuthenticatingWithOneDriveErrorText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingWithOneDriveErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackedUpItemValueText() As String
            Get
                Return ResourceManager.GetString("BackedUpItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackingUpMediaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("BackingUpMediaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackingUpValueText() As String
            Get
                Return ResourceManager.GetString("BackingUpValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupDestinationsText() As String
            Get
                Return ResourceManager.GetString("BackupDestinationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupDestinationText() As String
            Get
                Return ResourceManager.GetString("BackupDestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupHistoryText() As String
            Get
                Return ResourceManager.GetString("BackupHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupItemsText() As String
            Get
                Return ResourceManager.GetString("BackupItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupMenuItemText() As String
            Get
                Return ResourceManager.GetString("BackupMenuItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupMyriadMediaToDropboxText() As String
            Get
                Return ResourceManager.GetString("BackupMyriadMediaToDropboxText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupMyriadMediaToFTPServerText() As String
            Get
                Return ResourceManager.GetString("BackupMyriadMediaToFTPServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupMyriadMediaToLocalOrNetworkFolderText() As String
            Get
                Return ResourceManager.GetString("BackupMyriadMediaToLocalOrNetworkFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupMyriadMediaToMicrosoftOneDriveText() As String
            Get
                Return ResourceManager.GetString("BackupMyriadMediaToMicrosoftOneDriveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupOptionsText() As String
            Get
                Return ResourceManager.GetString("BackupOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupSettingsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("BackupSettingsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupSettingsText() As String
            Get
                Return ResourceManager.GetString("BackupSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupSourceColonText() As String
            Get
                Return ResourceManager.GetString("BackupSourceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupStatusText() As String
            Get
                Return ResourceManager.GetString("BackupStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BackupTypeText() As String
            Get
                Return ResourceManager.GetString("BackupTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BeforeThisDatabaseCanBeOpenedUpdateToFinalMyriadV5SpecificationText() As String
            Get
                Return ResourceManager.GetString("BeforeThisDatabaseCanBeOpenedUpdateToFinalMyriadV5SpecificationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotAddAnotherBackupDestinationOfTypeErrorText() As String
            Get
                Return ResourceManager.GetString("CannotAddAnotherBackupDestinationOfTypeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotEditBackupSettingsWhileRunningTurnOffMediaBackupFirstText() As String
            Get
                Return ResourceManager.GetString("CannotEditBackupSettingsWhileRunningTurnOffMediaBackupFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotEditMediaBackupWhileRunningTurnOffMediaBackupFirstText() As String
            Get
                Return ResourceManager.GetString("CannotEditMediaBackupWhileRunningTurnOffMediaBackupFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotHaveMultipleItemsOfSameMediaItemTypeErrorText() As String
            Get
                Return ResourceManager.GetString("CannotHaveMultipleItemsOfSameMediaItemTypeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotRestoreMediaWhileRunningTurnOffMediaBackupFirstText() As String
            Get
                Return ResourceManager.GetString("CannotRestoreMediaWhileRunningTurnOffMediaBackupFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckAllMediaAreBackedUpTooltip() As String
            Get
                Return ResourceManager.GetString("CheckAllMediaAreBackedUpTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckForNewBackupsEveryColonText() As String
            Get
                Return ResourceManager.GetString("CheckForNewBackupsEveryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingDeletedMediaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingDeletedMediaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CheckingMediaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("CheckingMediaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheStoredDropboxCredentialsTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheStoredDropboxCredentialsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearTheStoredOneDriveCredentialsTooltip() As String
            Get
                Return ResourceManager.GetString("ClearTheStoredOneDriveCredentialsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToTheBackupSourceErrorText() As String
            Get
                Return ResourceManager.GetString("ConnectingToTheBackupSourceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("CopyDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyDatabaseBackupsToCloudAccountText() As String
            Get
                Return ResourceManager.GetString("CopyDatabaseBackupsToCloudAccountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotBackupNotAuthenticatedErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotBackupNotAuthenticatedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToMyriadDatabaseNameText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToMyriadDatabaseNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCreateFolderOnValueText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateFolderOnValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingATaskToBackupTheFileErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingATaskToBackupTheFileErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseBackupIsUpToDateOnValueText() As String
            Get
                Return ResourceManager.GetString("DatabaseBackupIsUpToDateOnValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseBackupsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("DatabaseBackupsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteBackupDestinationPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteBackupDestinationPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletionOfMediaCancelledNewMediaToBackupText() As String
            Get
                Return ResourceManager.GetString("DeletionOfMediaCancelledNewMediaToBackupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationTypeText() As String
            Get
                Return ResourceManager.GetString("DestinationTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestWithCommaText() As String
            Get
                Return ResourceManager.GetString("DestWithCommaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryValueIsInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("DirectoryValueIsInvalidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryValueIsInvalidOrUnreachableErrorText() As String
            Get
                Return ResourceManager.GetString("DirectoryValueIsInvalidOrUnreachableErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoFullCheckOfModifiedMediaDeletedMediaEveryColonText() As String
            Get
                Return ResourceManager.GetString("DoFullCheckOfModifiedMediaDeletedMediaEveryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DropboxSettingsText() As String
            Get
                Return ResourceManager.GetString("DropboxSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaBackupMenuItemText() As String
            Get
                Return ResourceManager.GetString("EditMediaBackupMenuItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorBackingUpItemToValueText() As String
            Get
                Return ResourceManager.GetString("ErrorBackingUpItemToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorConnectingToDestinationText() As String
            Get
                Return ResourceManager.GetString("ErrorConnectingToDestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDeletingFromErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorDeletingFromErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorExportingTransportFileMediaIdText() As String
            Get
                Return ResourceManager.GetString("ErrorExportingTransportFileMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorListingFolderValueText() As String
            Get
                Return ResourceManager.GetString("ErrorListingFolderValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorQueryingDatabaseBackupErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorQueryingDatabaseBackupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorReadingLocalMediaErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorReadingLocalMediaErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorSigningInToDestinationErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorSigningInToDestinationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorVerifyingAccessToValueText() As String
            Get
                Return ResourceManager.GetString("ErrorVerifyingAccessToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingMediaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ExportingMediaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToBackupDatabaseBackupErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToBackupDatabaseBackupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCheckForDeletedItemsValueText() As String
            Get
                Return ResourceManager.GetString("FailedToCheckForDeletedItemsValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateFolderErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateFolderErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToImportValueIntoMediaIdText() As String
            Get
                Return ResourceManager.GetString("FailedToImportValueIntoMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadObjectInfoForValueErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadObjectInfoForValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FinishedFullBackupCheckText() As String
            Get
                Return ResourceManager.GetString("FinishedFullBackupCheckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FinishedUploadingDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("FinishedUploadingDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FoundMediaItemsOnValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FoundMediaItemsOnValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeMediaBackupsThatAreSameAsLocalMediaText() As String
            Get
                Return ResourceManager.GetString("IncludeMediaBackupsThatAreSameAsLocalMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastActionText() As String
            Get
                Return ResourceManager.GetString("LastActionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastBackupMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("LastBackupMediaIdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LastBackupTimeColonText() As String
            Get
                Return ResourceManager.GetString("LastBackupTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaBackupText() As String
            Get
                Return ResourceManager.GetString("MediaBackupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdUpToDateInCacheText() As String
            Get
                Return ResourceManager.GetString("MediaIdUpToDateInCacheText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemBackedUpToValueText() As String
            Get
                Return ResourceManager.GetString("MediaItemBackedUpToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemBackupAbortedText() As String
            Get
                Return ResourceManager.GetString("MediaItemBackupAbortedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemDeletedFromValueText() As String
            Get
                Return ResourceManager.GetString("MediaItemDeletedFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemQueuedForDeletionAfterValueText() As String
            Get
                Return ResourceManager.GetString("MediaItemQueuedForDeletionAfterValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemQueuedForUploadAfterText() As String
            Get
                Return ResourceManager.GetString("MediaItemQueuedForUploadAfterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaToBackupColonText() As String
            Get
                Return ResourceManager.GetString("MediaToBackupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MigrationOfLegacySettingsToThisVersionNotSupportedErrorText() As String
            Get
                Return ResourceManager.GetString("MigrationOfLegacySettingsToThisVersionNotSupportedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustLoginToAuthenticateBackupDestinationErrorText() As String
            Get
                Return ResourceManager.GetString("MustLoginToAuthenticateBackupDestinationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustReAuthenticateMyriadPlayoutBackupText() As String
            Get
                Return ResourceManager.GetString("MustReAuthenticateMyriadPlayoutBackupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSelectSomeMediaItemsToRestoreText() As String
            Get
                Return ResourceManager.GetString("MustSelectSomeMediaItemsToRestoreText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSpecifyTheFTPServerToBackupToText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyTheFTPServerToBackupToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadBackupFtpServerExampleText() As String
            Get
                Return ResourceManager.GetString("MyriadBackupFtpServerExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupAuthenticationFailedText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupAuthenticationFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupBackupErrorsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupBackupErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupBackupStoppedText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupBackupStoppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupEncounteredAuthenticationErrorsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupEncounteredAuthenticationErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupHasStoppedNoMoreFilesText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupHasStoppedNoMoreFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupIsRunningInTheBackgroundText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupIsRunningInTheBackgroundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutBackupRunningOnValueHasEncounteredErrorsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutBackupRunningOnValueHasEncounteredErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoBackupDestinationsConfiguredText() As String
            Get
                Return ResourceManager.GetString("NoBackupDestinationsConfiguredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConnectedBackupDestinationsText() As String
            Get
                Return ResourceManager.GetString("NoConnectedBackupDestinationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemsHaveBeenSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemsHaveBeenSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaWillBeBackedUpText() As String
            Get
                Return ResourceManager.GetString("NoMediaWillBeBackedUpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMoreFilesWillBeBackedUpToTheseDestinationsColonText() As String
            Get
                Return ResourceManager.GetString("NoMoreFilesWillBeBackedUpToTheseDestinationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMoreFilesWillBeBackedUpToValueText() As String
            Get
                Return ResourceManager.GetString("NoMoreFilesWillBeBackedUpToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoNewerDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("NoNewerDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowCredentialCheckFailedText() As String
            Get
                Return ResourceManager.GetString("NowCredentialCheckFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowValueBackedUpText() As String
            Get
                Return ResourceManager.GetString("NowValueBackedUpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowValueBackupAbortedText() As String
            Get
                Return ResourceManager.GetString("NowValueBackupAbortedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowValueDeletedText() As String
            Get
                Return ResourceManager.GetString("NowValueDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneDriveSettingsText() As String
            Get
                Return ResourceManager.GetString("OneDriveSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneMediaItemWillBeRestoredText() As String
            Get
                Return ResourceManager.GetString("OneMediaItemWillBeRestoredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenMyriadPlayoutBackupText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadPlayoutBackupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenMyriadPlayoutLocalSyncText() As String
            Get
                Return ResourceManager.GetString("OpenMyriadPlayoutLocalSyncText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OperationMayTakeTimeToCompleteBackingUpManyMediaItemsText() As String
            Get
                Return ResourceManager.GetString("OperationMayTakeTimeToCompleteBackingUpManyMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutBackupStartedText() As String
            Get
                Return ResourceManager.GetString("PlayoutBackupStartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayoutBackupStoppedText() As String
            Get
                Return ResourceManager.GetString("PlayoutBackupStoppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PreviouslyDeletedItemHasNewContentText() As String
            Get
                Return ResourceManager.GetString("PreviouslyDeletedItemHasNewContentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDeletedMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingDeletedMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDeletedMediaValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingDeletedMediaValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLocalDeletedMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLocalDeletedMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaFromBackupSourceErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaFromBackupSourceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMediaFromValueText() As String
            Get
                Return ResourceManager.GetString("ReadingMediaFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingPlayoutBackupSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingPlayoutBackupSettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingRemoteItemsOnValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingRemoteItemsOnValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResolveThisErrorAndSignInAgainText() As String
            Get
                Return ResourceManager.GetString("ResolveThisErrorAndSignInAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreMediaFromBackupMenuItemText() As String
            Get
                Return ResourceManager.GetString("RestoreMediaFromBackupMenuItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreMediaFromBackupText() As String
            Get
                Return ResourceManager.GetString("RestoreMediaFromBackupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreMediaText() As String
            Get
                Return ResourceManager.GetString("RestoreMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreMenuItemText() As String
            Get
                Return ResourceManager.GetString("RestoreMenuItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringMediaFromBackupSourceText() As String
            Get
                Return ResourceManager.GetString("RestoringMediaFromBackupSourceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokeTokenAsyncText() As String
            Get
                Return ResourceManager.GetString("RevokeTokenAsyncText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokingDropboxCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("RevokingDropboxCredentialsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheBackupDestinationErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheBackupDestinationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingThePlayoutBackupSettingsToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingThePlayoutBackupSettingsToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondsToWaitBackingUpAnItemToTheCloudColonText() As String
            Get
                Return ResourceManager.GetString("SecondsToWaitBackingUpAnItemToTheCloudColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondsToWaitDeletingAnItemFromTheCloudColonText() As String
            Get
                Return ResourceManager.GetString("SecondsToWaitDeletingAnItemFromTheCloudColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAMyriadDatabaseToCreateBackupsFromText() As String
            Get
                Return ResourceManager.GetString("SelectAMyriadDatabaseToCreateBackupsFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedItemWhichIsOlderThanTheLocalItemText() As String
            Get
                Return ResourceManager.GetString("SelectedItemWhichIsOlderThanTheLocalItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedSomeItemsWhichAreOlderThanTheLocalItemsText() As String
            Get
                Return ResourceManager.GetString("SelectedSomeItemsWhichAreOlderThanTheLocalItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectSourceFolderOfDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("SelectSourceFolderOfDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsAreOfTheWrongTypeErrorText() As String
            Get
                Return ResourceManager.GetString("SettingsAreOfTheWrongTypeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAllMediaText() As String
            Get
                Return ResourceManager.GetString("ShowAllMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowAvailableMediaBackupsText() As String
            Get
                Return ResourceManager.GetString("ShowAvailableMediaBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowMediaInTheRangeColonText() As String
            Get
                Return ResourceManager.GetString("ShowMediaInTheRangeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SignedInButCannotUseAccountWithMyriadPlayoutBackupErrorText() As String
            Get
                Return ResourceManager.GetString("SignedInButCannotUseAccountWithMyriadPlayoutBackupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SignInToDropboxSoBackupAccessYourFilesTooltip() As String
            Get
                Return ResourceManager.GetString("SignInToDropboxSoBackupAccessYourFilesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SignInToMicrosoftAzureToAccessYourOneDriveFilesTooltip() As String
            Get
                Return ResourceManager.GetString("SignInToMicrosoftAzureToAccessYourOneDriveFilesTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SourceFolderForDatabaseBackupsNotFoundText() As String
            Get
                Return ResourceManager.GetString("SourceFolderForDatabaseBackupsNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SourceWithCommaText() As String
            Get
                Return ResourceManager.GetString("SourceWithCommaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartBackupMenuText() As String
            Get
                Return ResourceManager.GetString("StartBackupMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartedFullBackupCheckText() As String
            Get
                Return ResourceManager.GetString("StartedFullBackupCheckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartedUploadingDatabaseBackupsText() As String
            Get
                Return ResourceManager.GetString("StartedUploadingDatabaseBackupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingOperationForMediaItemText() As String
            Get
                Return ResourceManager.GetString("StartingOperationForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StatusFailedWithCommaText() As String
            Get
                Return ResourceManager.GetString("StatusFailedWithCommaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StatusOKWithCommaText() As String
            Get
                Return ResourceManager.GetString("StatusOKWithCommaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopBackupMenuText() As String
            Get
                Return ResourceManager.GetString("StopBackupMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SyncingMediaEllipsisText() As String
            Get
                Return ResourceManager.GetString("SyncingMediaEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereWereNumberErrorsReportedWhilePreparingImportSummaryText() As String
            Get
                Return ResourceManager.GetString("ThereWereNumberErrorsReportedWhilePreparingImportSummaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheValueIsClosedText() As String
            Get
                Return ResourceManager.GetString("TheValueIsClosedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisProcessWillPerformTheFollowingActionsColonText() As String
            Get
                Return ResourceManager.GetString("ThisProcessWillPerformTheFollowingActionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeAuthenticationErrorText() As String
            Get
                Return ResourceManager.GetString("TimeAuthenticationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeErrorMessageText() As String
            Get
                Return ResourceManager.GetString("TimeErrorMessageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToSyncDatabasesValidSourceFolderMustBeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("ToSyncDatabasesValidSourceFolderMustBeSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseIpAddressBasedRateLimitingAsAnAdditionalSecurityPrecautionText() As String
            Get
                Return ResourceManager.GetString("UseIpAddressBasedRateLimitingAsAnAdditionalSecurityPrecautionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value01From23Text() As String
            Get
                Return ResourceManager.GetString("Value01From23Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAuthenticationErrorText() As String
            Get
                Return ResourceManager.GetString("ValueAuthenticationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueBackupErrorMessageText() As String
            Get
                Return ResourceManager.GetString("ValueBackupErrorMessageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ValueMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaItemsWillBeRestoredText() As String
            Get
                Return ResourceManager.GetString("ValueMediaItemsWillBeRestoredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueQuotaErrorText() As String
            Get
                Return ResourceManager.GetString("ValueQuotaErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VerifyAccessText() As String
            Get
                Return ResourceManager.GetString("VerifyAccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotHaveOverlappingMediaIdRangesErrorText() As String
            Get
                Return ResourceManager.GetString("YouCannotHaveOverlappingMediaIdRangesErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustChooseABackupSourceText() As String
            Get
                Return ResourceManager.GetString("YouMustChooseABackupSourceText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
