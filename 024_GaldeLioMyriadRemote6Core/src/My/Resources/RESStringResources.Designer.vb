Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class RESStringResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadRemote6.Core.RESStringResources", GetType(RESStringResources).Assembly)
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
        
        Public Shared ReadOnly Property ActiveConnectionsOpenParenthesisText() As String
            Get
                Return ResourceManager.GetString("ActiveConnectionsOpenParenthesisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActiveTasksOpenParenthesisText() As String
            Get
                Return ResourceManager.GetString("ActiveTasksOpenParenthesisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowAMaximumOfText() As String
            Get
                Return ResourceManager.GetString("AllowAMaximumOfText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowRemoteLoginEvenIfPasswordBlankOrMatchLoginText() As String
            Get
                Return ResourceManager.GetString("AllowRemoteLoginEvenIfPasswordBlankOrMatchLoginText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowRemoteUsersWithEditHourRestrictionsToConnectEarlyText() As String
            Get
                Return ResourceManager.GetString("AllowRemoteUsersWithEditHourRestrictionsToConnectEarlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowUsersToUseAMyriadNewsDatabaseText() As String
            Get
                Return ResourceManager.GetString("AllowUsersToUseAMyriadNewsDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnywhereCloudMenuText() As String
            Get
                Return ResourceManager.GetString("AnywhereCloudMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property APIKeyForOpenAPIReadRequestsText() As String
            Get
                Return ResourceManager.GetString("APIKeyForOpenAPIReadRequestsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property APIKeyForOpenAPIWriteRequestsText() As String
            Get
                Return ResourceManager.GetString("APIKeyForOpenAPIWriteRequestsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationOptionsTabCaption() As String
            Get
                Return ResourceManager.GetString("ApplicationOptionsTabCaption", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureDisconnectUserPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureDisconnectUserPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AudioTabCaptionText() As String
            Get
                Return ResourceManager.GetString("AudioTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BrowseForProgramFileTooltip() As String
            Get
                Return ResourceManager.GetString("BrowseForProgramFileTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CancelTaskTooltip() As String
            Get
                Return ResourceManager.GetString("CancelTaskTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ChangedPasswordForUserViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("ChangedPasswordForUserViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckCreatePreviewFileOptionsHeaderText() As String
            Get
                Return ResourceManager.GetString("CheckCreatePreviewFileOptionsHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectedUsingColonText() As String
            Get
                Return ResourceManager.GetString("ConnectedUsingColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("ConnectionsTabCaptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotCreateANewRESCertificateText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateANewRESCertificateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotFindConnectionText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindConnectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotImportTheRESCertificateText() As String
            Get
                Return ResourceManager.GetString("CouldNotImportTheRESCertificateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotReadAppStatusText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadAppStatusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldntFindConnectionErrorText() As String
            Get
                Return ResourceManager.GetString("CouldntFindConnectionErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateTestConnectionToMyriadPlayoutMenuText() As String
            Get
                Return ResourceManager.GetString("CreateTestConnectionToMyriadPlayoutMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingNewRESCertificateEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingNewRESCertificateEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultAnywherePortText() As String
            Get
                Return ResourceManager.GetString("DefaultAnywherePortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DirectoryForRemoteUploadsText() As String
            Get
                Return ResourceManager.GetString("DirectoryForRemoteUploadsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisconnectThisUserTooltip() As String
            Get
                Return ResourceManager.GetString("DisconnectThisUserTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DoNotUseStereoToolWithNoLicenseWarningText() As String
            Get
                Return ResourceManager.GetString("DoNotUseStereoToolWithNoLicenseWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorOccurredAttemptingToCreateRESCertificateText() As String
            Get
                Return ResourceManager.GetString("ErrorOccurredAttemptingToCreateRESCertificateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToReadItemsFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToReadItemsFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToStartRemoteEditEngineColonText() As String
            Get
                Return ResourceManager.GetString("FailedToStartRemoteEditEngineColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FeedbackSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("FeedbackSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransfersColonText() As String
            Get
                Return ResourceManager.GetString("FileTransfersColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindingUserInDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("FindingUserInDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FindOutMoreAboutMyriadAnywhereCloudMenuText() As String
            Get
                Return ResourceManager.GetString("FindOutMoreAboutMyriadAnywhereCloudMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForceAnywhereTunnelServiceRestartMenuText() As String
            Get
                Return ResourceManager.GetString("ForceAnywhereTunnelServiceRestartMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForceDisconnectingUserSessionViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("ForceDisconnectingUserSessionViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingStandardRESCertificateEllipsisText() As String
            Get
                Return ResourceManager.GetString("ImportingStandardRESCertificateEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InstallStartAnywhereTunnelServiceMenuText() As String
            Get
                Return ResourceManager.GetString("InstallStartAnywhereTunnelServiceMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LastUploadColonText() As String
            Get
                Return ResourceManager.GetString("LastUploadColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LocationCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("LocationCouldNotBeReadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoggedInAsUserText() As String
            Get
                Return ResourceManager.GetString("LoggedInAsUserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LoginMenuText() As String
            Get
                Return ResourceManager.GetString("LoginMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManageMyriadAnywhereCloudAccountMenuText() As String
            Get
                Return ResourceManager.GetString("ManageMyriadAnywhereCloudAccountMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxNumberOfProcessingInstancesColonText() As String
            Get
                Return ResourceManager.GetString("MaxNumberOfProcessingInstancesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustNowSelectStereoToolSettingsFileText() As String
            Get
                Return ResourceManager.GetString("MustNowSelectStereoToolSettingsFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAnywhereHTTPSPortText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereHTTPSPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAnywhereMinimumWindows8OrServer2016WarningText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereMinimumWindows8OrServer2016WarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadAnywhereNotSupportedOnThisOSWarningText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereNotSupportedOnThisOSWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadDatabaseSettingsMenuRequiresLoginText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseSettingsMenuRequiresLoginText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoAnywhereApiKeyUseCommandLinePromptText() As String
            Get
                Return ResourceManager.GetString("NoAnywhereApiKeyUseCommandLinePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoLogItemsFoundForSpecifiedParametersText() As String
            Get
                Return ResourceManager.GetString("NoLogItemsFoundForSpecifiedParametersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoOpenStationDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoOpenStationDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPlayoutLocationsEnabledForRemoteAccessText() As String
            Get
                Return ResourceManager.GetString("NoPlayoutLocationsEnabledForRemoteAccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoSecurityInfoText() As String
            Get
                Return ResourceManager.GetString("NoSecurityInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteRequiresAdditionalStationEnablerLicensingText() As String
            Get
                Return ResourceManager.GetString("NoteRequiresAdditionalStationEnablerLicensingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnePreviewFileAlreadyExistsAndIsUpToDateText() As String
            Get
                Return ResourceManager.GetString("OnePreviewFileAlreadyExistsAndIsUpToDateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnePreviewWasCreatedText() As String
            Get
                Return ResourceManager.GetString("OnePreviewWasCreatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyUseThisForTestingTheRESTAPIText() As String
            Get
                Return ResourceManager.GetString("OnlyUseThisForTestingTheRESTAPIText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenAdditionalHTTPTestPortText() As String
            Get
                Return ResourceManager.GetString("OpenAdditionalHTTPTestPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenAPIUrlColonText() As String
            Get
                Return ResourceManager.GetString("OpenAPIUrlColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenRemoteEditServerTaskbarMenuText() As String
            Get
                Return ResourceManager.GetString("OpenRemoteEditServerTaskbarMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenTunnelStatusPageMenuText() As String
            Get
                Return ResourceManager.GetString("OpenTunnelStatusPageMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PairedLiveRoomWithLocationText() As String
            Get
                Return ResourceManager.GetString("PairedLiveRoomWithLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayoutColonText() As String
            Get
                Return ResourceManager.GetString("PlayoutColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreSeedAudioCacheMenuText() As String
            Get
                Return ResourceManager.GetString("PreSeedAudioCacheMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreSeedAudioCacheTitleText() As String
            Get
                Return ResourceManager.GetString("PreSeedAudioCacheTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewFileCreationInProgressNoCloseWindowText() As String
            Get
                Return ResourceManager.GetString("PreviewFileCreationInProgressNoCloseWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewFilesAlreadyExistAndAreUpToDateWithCountText() As String
            Get
                Return ResourceManager.GetString("PreviewFilesAlreadyExistAndAreUpToDateWithCountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreviewsWereCreatedWithCountText() As String
            Get
                Return ResourceManager.GetString("PreviewsWereCreatedWithCountText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessAllUploadedVoiceLinksUsingAnExternalUtilityText() As String
            Get
                Return ResourceManager.GetString("ProcessAllUploadedVoiceLinksUsingAnExternalUtilityText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProcessingExecutableFileText() As String
            Get
                Return ResourceManager.GetString("ProcessingExecutableFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RefreshTunnelServiceMenuOptionsMenuText() As String
            Get
                Return ResourceManager.GetString("RefreshTunnelServiceMenuOptionsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RejectedDeletingCredentialRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedDeletingCredentialRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RejectedReadingCredentialsRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedReadingCredentialsRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RejectedWritingCredentialRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedWritingCredentialRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestToPairLiveRoomWithLocationText() As String
            Get
                Return ResourceManager.GetString("RequestToPairLiveRoomWithLocationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReRunRESConfigMenuText() As String
            Get
                Return ResourceManager.GetString("ReRunRESConfigMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RESSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("RESSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RestartAnywhereTunnelServiceMenuText() As String
            Get
                Return ResourceManager.GetString("RestartAnywhereTunnelServiceMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RESVTReplaceArgumentsPromptText() As String
            Get
                Return ResourceManager.GetString("RESVTReplaceArgumentsPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SecuritySettingsText() As String
            Get
                Return ResourceManager.GetString("SecuritySettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedLocationsCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("SelectedLocationsCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectingEllipsisText() As String
            Get
                Return ResourceManager.GetString("SelectingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionStartColonText() As String
            Get
                Return ResourceManager.GetString("SessionStartColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionText() As String
            Get
                Return ResourceManager.GetString("SessionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShuttingDownRemoteeditengineEllipsisText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownRemoteeditengineEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StagingDirectoryUsedForRemoteUploadsPriorToImportText() As String
            Get
                Return ResourceManager.GetString("StagingDirectoryUsedForRemoteUploadsPriorToImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartCreatingPreviewFilesTooltip() As String
            Get
                Return ResourceManager.GetString("StartCreatingPreviewFilesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartedByColonText() As String
            Get
                Return ResourceManager.GetString("StartedByColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingAnywhereTunnelAppValuesText() As String
            Get
                Return ResourceManager.GetString("StartingAnywhereTunnelAppValuesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartingRemoteEditServerEngineEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingRemoteEditServerEngineEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationInformationHeaderText() As String
            Get
                Return ResourceManager.GetString("StationInformationHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteAdministrationText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteAdministrationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteAutoImporterManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteAutoImporterManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteDirectoryManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteDirectoryManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteImporterGroupManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteImporterGroupManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteMyriadNewsAccessText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteMyriadNewsAccessText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteOCPManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteOCPManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteScheduleManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteScheduleManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotEnabledForRemoteSecurityManagementText() As String
            Get
                Return ResourceManager.GetString("StationNotEnabledForRemoteSecurityManagementText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationReportsHeaderText() As String
            Get
                Return ResourceManager.GetString("StationReportsHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StereoToolLicenseKeyMustStartWithText() As String
            Get
                Return ResourceManager.GetString("StereoToolLicenseKeyMustStartWithText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopCreatingPreviewFilesTooltip() As String
            Get
                Return ResourceManager.GetString("StopCreatingPreviewFilesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessExitCodeColonText() As String
            Get
                Return ResourceManager.GetString("SuccessExitCodeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestingConnectionToColonText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestStatusColonText() As String
            Get
                Return ResourceManager.GetString("TestStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheLocationCouldNotBeUpdatedText() As String
            Get
                Return ResourceManager.GetString("TheLocationCouldNotBeUpdatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeoutMinutesText() As String
            Get
                Return ResourceManager.GetString("TimeoutMinutesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UninstallAnywhereTunnelServiceMenuText() As String
            Get
                Return ResourceManager.GetString("UninstallAnywhereTunnelServiceMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseLegacyMyriadSENewsDatabaseText() As String
            Get
                Return ResourceManager.GetString("UseLegacyMyriadSENewsDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserCannotChangeDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("UserCannotChangeDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNoPermissionChangePasswordForOtherUsersText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionChangePasswordForOtherUsersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNoPermissionMassEditLogRemotelyErrorText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionMassEditLogRemotelyErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNoPermissionToConnectText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionToConnectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNoPermissionToIssueTokensForOtherUsersText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionToIssueTokensForOtherUsersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UserNotFoundText() As String
            Get
                Return ResourceManager.GetString("UserNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersToBeConnectedAtTheSameTimeText() As String
            Get
                Return ResourceManager.GetString("UsersToBeConnectedAtTheSameTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueErrorsOccurredAttemptingToCreateRESCertificateText() As String
            Get
                Return ResourceManager.GetString("ValueErrorsOccurredAttemptingToCreateRESCertificateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VoiceLinkAudioProcessingHeaderText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkAudioProcessingHeaderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VoiceLinksCannotBeProcessedIfUsingOpusText() As String
            Get
                Return ResourceManager.GetString("VoiceLinksCannotBeProcessedIfUsingOpusText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WARNINGRESTAPITestWebserviceAlsoAvailableOnHostPortText() As String
            Get
                Return ResourceManager.GetString("WARNINGRESTAPITestWebserviceAlsoAvailableOnHostPortText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatIsYourStereoToolLicenseKeyPromptText() As String
            Get
                Return ResourceManager.GetString("WhatIsYourStereoToolLicenseKeyPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Windows10Server2016RecommendedText() As String
            Get
                Return ResourceManager.GetString("Windows10Server2016RecommendedText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
