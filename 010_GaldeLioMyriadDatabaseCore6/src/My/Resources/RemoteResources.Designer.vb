Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class RemoteResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.RemoteResources", GetType(RemoteResources).Assembly)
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
        
        '''<summary>
        '''  Looks up a localized string similar to Account is linked to Active Directory so cannot change password using Myriad.
        '''</summary>
        Public Shared ReadOnly Property AccountIsLinkedToActiveDirectorySoCannotChangePasswordUsingMyriadText() As String
            Get
                Return ResourceManager.GetString("AccountIsLinkedToActiveDirectorySoCannotChangePasswordUsingMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Adding connection {0} to the connection list.
        '''</summary>
        Public Shared ReadOnly Property AddingConnectionValueText() As String
            Get
                Return ResourceManager.GetString("AddingConnectionValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Allow Log and Dashboard control in compact mode.
        '''</summary>
        Public Shared ReadOnly Property AllowLogAndDashboardControlInCompactModeText() As String
            Get
                Return ResourceManager.GetString("AllowLogAndDashboardControlInCompactModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Already initialised.
        '''</summary>
        Public Shared ReadOnly Property AlreadyInitialisedText() As String
            Get
                Return ResourceManager.GetString("AlreadyInitialisedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Application version: {0}.
        '''</summary>
        Public Shared ReadOnly Property ApplicationVersionValueText() As String
            Get
                Return ResourceManager.GetString("ApplicationVersionValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The application version could not be read from Myriad Playout or Myriad Playout REST API (after 3 tries).
        '''</summary>
        Public Shared ReadOnly Property AppVersionCouldNotBeReadFromMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("AppVersionCouldNotBeReadFromMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Audio file parts cannot be requested from the version of Playout Remote you are using.
        '''</summary>
        Public Shared ReadOnly Property AudioFilePartNotSupportedErrorText() As String
            Get
                Return ResourceManager.GetString("AudioFilePartNotSupportedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A platform account was found but you do not have access to the Myriad service. Select a different account or contact support for further assistance..
        '''</summary>
        Public Shared ReadOnly Property BroadcastDotRadioAccountWasFoundButNoAccessToMyriadText() As String
            Get
                Return ResourceManager.GetString("BroadcastDotRadioAccountWasFoundButNoAccessToMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cannot close there are {0} active tasks..
        '''</summary>
        Public Shared ReadOnly Property CannotCloseThereAreValueActiveTasksText() As String
            Get
                Return ResourceManager.GetString("CannotCloseThereAreValueActiveTasksText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot download part of media if compression quality is High, VeryHigh or Medium. As soon as a player has played the first 2 seconds of the file it is automatically removed. Maybe try again with a compression rate of Best or higher?.
        '''</summary>
        Public Shared ReadOnly Property CannotDownloadPartOfMediaIfCompressedHighErrorText() As String
            Get
                Return ResourceManager.GetString("CannotDownloadPartOfMediaIfCompressedHighErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to It is not possible to specify a port for connections to Myriad Playout 5. The default Playout 5 remote port is 5050. Please see Playout&apos;s ReadMe for more information.
        '''</summary>
        Public Shared ReadOnly Property CannotSpecifyPortForConnectionsToMyriadPlayoutV5Text() As String
            Get
                Return ResourceManager.GetString("CannotSpecifyPortForConnectionsToMyriadPlayoutV5Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Changed security group via REST API.
        '''</summary>
        Public Shared ReadOnly Property ChangedSecurityGroupViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("ChangedSecurityGroupViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Changing the staging directory failed.
        '''</summary>
        Public Shared ReadOnly Property ChangingTheStagingDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("ChangingTheStagingDirectoryErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cleaning up previous sessions in {0} - completed.
        '''</summary>
        Public Shared ReadOnly Property CleaningUpPreviousSessionsInValueCompleteText() As String
            Get
                Return ResourceManager.GetString("CleaningUpPreviousSessionsInValueCompleteText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cleaning up previous sessions in {0}...
        '''</summary>
        Public Shared ReadOnly Property CleaningUpPreviousSessionsInValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("CleaningUpPreviousSessionsInValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Closing news database.
        '''</summary>
        Public Shared ReadOnly Property ClosingNewsDatabaseText() As String
            Get
                Return ResourceManager.GetString("ClosingNewsDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Completed checking decks....
        '''</summary>
        Public Shared ReadOnly Property CompletedCheckingDecksEllipsisText() As String
            Get
                Return ResourceManager.GetString("CompletedCheckingDecksEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reception Area.
        '''</summary>
        Public Shared ReadOnly Property ComputerCaptionExampleText() As String
            Get
                Return ResourceManager.GetString("ComputerCaptionExampleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reception.
        '''</summary>
        Public Shared ReadOnly Property ComputerNameExampleText() As String
            Get
                Return ResourceManager.GetString("ComputerNameExampleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connected to {0}.
        '''</summary>
        Public Shared ReadOnly Property ConnectedToItemText() As String
            Get
                Return ResourceManager.GetString("ConnectedToItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connected via {0}.
        '''</summary>
        Public Shared ReadOnly Property ConnectedViaValueText() As String
            Get
                Return ResourceManager.GetString("ConnectedViaValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connecting to {0}.
        '''</summary>
        Public Shared ReadOnly Property ConnectingToItemText() As String
            Get
                Return ResourceManager.GetString("ConnectingToItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection Mode:.
        '''</summary>
        Public Shared ReadOnly Property ConnectionModeColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionModeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection result: {0}.
        '''</summary>
        Public Shared ReadOnly Property ConnectionResultValueText() As String
            Get
                Return ResourceManager.GetString("ConnectionResultValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection state changed: {0}.
        '''</summary>
        Public Shared ReadOnly Property ConnectionStateChangedValueText() As String
            Get
                Return ResourceManager.GetString("ConnectionStateChangedValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connections to Myriad Network SEe are not supported..
        '''</summary>
        Public Shared ReadOnly Property ConnectionsToMyriadNetworkSEeNotSupportedErrorText() As String
            Get
                Return ResourceManager.GetString("ConnectionsToMyriadNetworkSEeNotSupportedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connections to Myriad Playout V4 are not supported..
        '''</summary>
        Public Shared ReadOnly Property ConnectionsToMyriadPlayoutV4NotSupportedErrorText() As String
            Get
                Return ResourceManager.GetString("ConnectionsToMyriadPlayoutV4NotSupportedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection to {0} closed..
        '''</summary>
        Public Shared ReadOnly Property ConnectionToItemClosedText() As String
            Get
                Return ResourceManager.GetString("ConnectionToItemClosedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection to {0} faulted..
        '''</summary>
        Public Shared ReadOnly Property ConnectionToItemFaultedText() As String
            Get
                Return ResourceManager.GetString("ConnectionToItemFaultedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connect to the remote computer.
        '''</summary>
        Public Shared ReadOnly Property ConnectToTheRemoteComputerTooltip() As String
            Get
                Return ResourceManager.GetString("ConnectToTheRemoteComputerTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Converting media item {0} ({1}%)....
        '''</summary>
        Public Shared ReadOnly Property ConvertingMediaItemValuePercentageEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConvertingMediaItemValuePercentageEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copying item to {0}....
        '''</summary>
        Public Shared ReadOnly Property CopyingItemToValueText() As String
            Get
                Return ResourceManager.GetString("CopyingItemToValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not create connection.
        '''</summary>
        Public Shared ReadOnly Property CouldNotCreateConnectionErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateConnectionErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not find drive to create staging directory for {0}.
        '''</summary>
        Public Shared ReadOnly Property CouldNotFindDriveCreateStagingDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotFindDriveCreateStagingDirectoryErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not load favourites sets from database.
        '''</summary>
        Public Shared ReadOnly Property CouldNotLoadFavouritesSetsText() As String
            Get
                Return ResourceManager.GetString("CouldNotLoadFavouritesSetsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not open dedicated connection to Myriad Database.
        '''</summary>
        Public Shared ReadOnly Property CouldNotOpenDedicatedConnectionToMyriadDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenDedicatedConnectionToMyriadDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Created new administrator via REST API.
        '''</summary>
        Public Shared ReadOnly Property CreatedNewAdministratorViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("CreatedNewAdministratorViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating peak file....
        '''</summary>
        Public Shared ReadOnly Property CreatingPeakFileText() As String
            Get
                Return ResourceManager.GetString("CreatingPeakFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating preview file for media item {0}.
        '''</summary>
        Public Shared ReadOnly Property CreatingPreviewFileForMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("CreatingPreviewFileForMediaItemValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creating the staging directory failed.
        '''</summary>
        Public Shared ReadOnly Property CreatingTheStagingDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingTheStagingDirectoryErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Creation of transport file for media {0} failed..
        '''</summary>
        Public Shared ReadOnly Property CreationOfTransportFileForMediaIdValueFailedText() As String
            Get
                Return ResourceManager.GetString("CreationOfTransportFileForMediaIdValueFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Critical command line processors cannot process Opus audio files so VT processing disabled..
        '''</summary>
        Public Shared ReadOnly Property CriticalCommandLineProcessorsCannotProcessOpusAudioFilesSoVTProcessingDisabledText() As String
            Get
                Return ResourceManager.GetString("CriticalCommandLineProcessorsCannotProcessOpusAudioFilesSoVTProcessingDisabled" &
                        "Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Database name was not specified.
        '''</summary>
        Public Shared ReadOnly Property DatabaseNameNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("DatabaseNameNotSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleted user token via REST API.
        '''</summary>
        Public Shared ReadOnly Property DeletedUserTokenViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("DeletedUserTokenViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleting connection....
        '''</summary>
        Public Shared ReadOnly Property DeletingConnectionText() As String
            Get
                Return ResourceManager.GetString("DeletingConnectionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleting temporary decoded file {0} failed..
        '''</summary>
        Public Shared ReadOnly Property DeletingTemporaryDecodedFileValueFailedErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingTemporaryDecodedFileValueFailedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleting temporary decoded file {0}....
        '''</summary>
        Public Shared ReadOnly Property DeletingTemporaryDecodedFileValueText() As String
            Get
                Return ResourceManager.GetString("DeletingTemporaryDecodedFileValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleting temporary received file....
        '''</summary>
        Public Shared ReadOnly Property DeletingTemporaryReceivedFileText() As String
            Get
                Return ResourceManager.GetString("DeletingTemporaryReceivedFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Deleting the temporary received file {0} failed..
        '''</summary>
        Public Shared ReadOnly Property DeletingTheTemporaryReceivedFileValueFailedErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingTheTemporaryReceivedFileValueFailedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Disconnect from the remote computer.
        '''</summary>
        Public Shared ReadOnly Property DisconnectFromTheRemoteComputerTooltip() As String
            Get
                Return ResourceManager.GetString("DisconnectFromTheRemoteComputerTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Display Options:.
        '''</summary>
        Public Shared ReadOnly Property DisplayOptionsCapitalsColonText() As String
            Get
                Return ResourceManager.GetString("DisplayOptionsCapitalsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Display options:.
        '''</summary>
        Public Shared ReadOnly Property DisplayOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DisplayOptionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You don&apos;t have the correct permissions to edit live read scripts..
        '''</summary>
        Public Shared ReadOnly Property DontHaveCorrectPermissionsToEditLiveReadScriptsErrorText() As String
            Get
                Return ResourceManager.GetString("DontHaveCorrectPermissionsToEditLiveReadScriptsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Download media pack via REST API.
        '''</summary>
        Public Shared ReadOnly Property DownloadMediaPackViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("DownloadMediaPackViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Download of media file failed..
        '''</summary>
        Public Shared ReadOnly Property DownloadOfMediaFileFailedErrorText() As String
            Get
                Return ResourceManager.GetString("DownloadOfMediaFileFailedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Download of media item audio failed..
        '''</summary>
        Public Shared ReadOnly Property DownloadOfMediaFileItemFailedErrorText() As String
            Get
                Return ResourceManager.GetString("DownloadOfMediaFileItemFailedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enabled Voice + Link processing, so must select executable first.
        '''</summary>
        Public Shared ReadOnly Property EnabledVoiceLinkProcessingSoMustSelectExecutableText() As String
            Get
                Return ResourceManager.GetString("EnabledVoiceLinkProcessingSoMustSelectExecutableText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enhanced scheduling activated - checking decks....
        '''</summary>
        Public Shared ReadOnly Property EnhancedSchedulingActivatedCheckingDecksEllipsisText() As String
            Get
                Return ResourceManager.GetString("EnhancedSchedulingActivatedCheckingDecksEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error copying item to {0}..
        '''</summary>
        Public Shared ReadOnly Property ErrorCopyingItemToValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorCopyingItemToValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred creating transport file for {0}..
        '''</summary>
        Public Shared ReadOnly Property ErrorOccurredCreatingTransportFileValueText() As String
            Get
                Return ResourceManager.GetString("ErrorOccurredCreatingTransportFileValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed listening for Myriad Anywhere connections - try running netsh.
        '''</summary>
        Public Shared ReadOnly Property FailedListeningForMyriadAnywhereConnectionsTryRunningNetshText() As String
            Get
                Return ResourceManager.GetString("FailedListeningForMyriadAnywhereConnectionsTryRunningNetshText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed listening for new Myriad Anywhere connections at {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedListeningForNewMyriadAnywhereConnectionsAtUrlErrorText() As String
            Get
                Return ResourceManager.GetString("FailedListeningForNewMyriadAnywhereConnectionsAtUrlErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to connect to {0}:.
        '''</summary>
        Public Shared ReadOnly Property FailedToConnectToItemDescText() As String
            Get
                Return ResourceManager.GetString("FailedToConnectToItemDescText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to convert file to MediaWall format..
        '''</summary>
        Public Shared ReadOnly Property FailedToConvertFileToMediaWallFormatErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToConvertFileToMediaWallFormatErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to copy converted file to MediaWall format..
        '''</summary>
        Public Shared ReadOnly Property FailedToCopyConvertedFileToMediaWallFormatErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToCopyConvertedFileToMediaWallFormatErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to copy file to MediaWall..
        '''</summary>
        Public Shared ReadOnly Property FailedToCopyFileToMediaWallErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToCopyFileToMediaWallErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to copy processed file into media directory..
        '''</summary>
        Public Shared ReadOnly Property FailedToCopyProcessedFileIntoMediaDirectoryText() As String
            Get
                Return ResourceManager.GetString("FailedToCopyProcessedFileIntoMediaDirectoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to create staging folder {0}....
        '''</summary>
        Public Shared ReadOnly Property FailedToCreateStagingFolderValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateStagingFolderValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to create transport files staging folder {0}....
        '''</summary>
        Public Shared ReadOnly Property FailedToCreateTransportFilesStagingFolderValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateTransportFilesStagingFolderValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to delete user security token for user via REST API.
        '''</summary>
        Public Shared ReadOnly Property FailedToDeleteUserSecurityTokenForUserViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteUserSecurityTokenForUserViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to issue user security token for user via REST API..
        '''</summary>
        Public Shared ReadOnly Property FAILEDToIssueUserSecurityTokenForUserViaRESTAPIErrorText() As String
            Get
                Return ResourceManager.GetString("FAILEDToIssueUserSecurityTokenForUserViaRESTAPIErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to open Myriad Database {0}....
        '''</summary>
        Public Shared ReadOnly Property FailedToOpenMyriadDatabaseValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("FailedToOpenMyriadDatabaseValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to prepare media file..
        '''</summary>
        Public Shared ReadOnly Property FailedToPrepareMediaFileErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToPrepareMediaFileErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to revoke user security token via REST API.
        '''</summary>
        Public Shared ReadOnly Property FailedToRevokeUserSecurityTokenViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("FailedToRevokeUserSecurityTokenViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Finalising uploaded media file {0}.
        '''</summary>
        Public Shared ReadOnly Property FinalisingUploadedMediaFileValueText() As String
            Get
                Return ResourceManager.GetString("FinalisingUploadedMediaFileValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The first station does not have a platform API key configured. This is required for setup and authentication..
        '''</summary>
        Public Shared ReadOnly Property FirstStationDoesNotHaveBRAPIKeyConfiguredErrorText() As String
            Get
                Return ResourceManager.GetString("FirstStationDoesNotHaveBRAPIKeyConfiguredErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Force restart of tunnel app service, may close connections.
        '''</summary>
        Public Shared ReadOnly Property ForceRestartTunnelAppServiceCloseConnectionsPromptText() As String
            Get
                Return ResourceManager.GetString("ForceRestartTunnelAppServiceCloseConnectionsPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string pointing to more info about Myriad Anywhere Cloud.
        '''</summary>
        Public Shared ReadOnly Property ForMoreInfoAboutMyriadAnywhereCloudVisitMyriadanywhereComText() As String
            Get
                Return ResourceManager.GetString("ForMoreInfoAboutMyriadAnywhereCloudVisitMyriadanywhereComText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (from remote item).
        '''</summary>
        Public Shared ReadOnly Property FromRemoteItemParenthesesText() As String
            Get
                Return ResourceManager.GetString("FromRemoteItemParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (Gap: {0}).
        '''</summary>
        Public Shared ReadOnly Property GapTimeParenthesesText() As String
            Get
                Return ResourceManager.GetString("GapTimeParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Imported media file to media ID {0}.
        '''</summary>
        Public Shared ReadOnly Property ImportedMediaFileToMediaIdValueText() As String
            Get
                Return ResourceManager.GetString("ImportedMediaFileToMediaIdValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing item into {0} via REST API.
        '''</summary>
        Public Shared ReadOnly Property ImportingItemIntoValueViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("ImportingItemIntoValueViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information for the &apos;On Air&apos; location could not be found.
        '''</summary>
        Public Shared ReadOnly Property InformationForTheOnAirLocationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("InformationForTheOnAirLocationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Information to show at startup:.
        '''</summary>
        Public Shared ReadOnly Property InformationToShowAtStartupColonText() As String
            Get
                Return ResourceManager.GetString("InformationToShowAtStartupColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid credentials - cannot use Day codes for remote.&lt;LF&gt;&lt;LF&gt;Playout Remote is a Pro feature of Playout.
        '''</summary>
        Public Shared ReadOnly Property InvalidCredentialsCannotUseDayCodesForRemoteErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidCredentialsCannotUseDayCodesForRemoteErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid credentials.
        '''</summary>
        Public Shared ReadOnly Property InvalidCredentialsErrorText() As String
            Get
                Return ResourceManager.GetString("InvalidCredentialsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid file part specified.
        '''</summary>
        Public Shared ReadOnly Property InvalidFilePartText() As String
            Get
                Return ResourceManager.GetString("InvalidFilePartText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid path.
        '''</summary>
        Public Shared ReadOnly Property InvalidPathText() As String
            Get
                Return ResourceManager.GetString("InvalidPathText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid REST params specified.
        '''</summary>
        Public Shared ReadOnly Property InvalidRESTParamsSpecifiedText() As String
            Get
                Return ResourceManager.GetString("InvalidRESTParamsSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid Session Id.
        '''</summary>
        Public Shared ReadOnly Property InvalidSessionIdText() As String
            Get
                Return ResourceManager.GetString("InvalidSessionIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Issued user token for user via REST API.
        '''</summary>
        Public Shared ReadOnly Property IssuedUserTokenForUserViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("IssuedUserTokenForUserViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} connected.
        '''</summary>
        Public Shared ReadOnly Property ItemConnectedText() As String
            Get
                Return ResourceManager.GetString("ItemConnectedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} on {1}.
        '''</summary>
        Public Shared ReadOnly Property ItemOnValueText() As String
            Get
                Return ResourceManager.GetString("ItemOnValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Launching RESConfig - did not allow tool to run. In Windows browse to {0} and select RESConfig.
        '''</summary>
        Public Shared ReadOnly Property LaunchingRESConfigDidNotAllowToolToRunErrorText() As String
            Get
                Return ResourceManager.GetString("LaunchingRESConfigDidNotAllowToolToRunErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login failure - too many recent attempts by this user.
        '''</summary>
        Public Shared ReadOnly Property LoginFailureTooManyRecentAttemptsByThisUserErrorText() As String
            Get
                Return ResourceManager.GetString("LoginFailureTooManyRecentAttemptsByThisUserErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login failure - too many recent attempts from this IP address.
        '''</summary>
        Public Shared ReadOnly Property LoginFailureTooManyRecentAttemptsFromThisIpAddressErrorText() As String
            Get
                Return ResourceManager.GetString("LoginFailureTooManyRecentAttemptsFromThisIpAddressErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login failure: {0}.
        '''</summary>
        Public Shared ReadOnly Property LoginFailureValueErrorText() As String
            Get
                Return ResourceManager.GetString("LoginFailureValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login rejected - password not complex enough/recently used - please contact sysadmin.
        '''</summary>
        Public Shared ReadOnly Property LoginRejectedPasswordNotComplexEnoughContactSysAdminText() As String
            Get
                Return ResourceManager.GetString("LoginRejectedPasswordNotComplexEnoughContactSysAdminText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logout of Myriad Remote Edit Server?.
        '''</summary>
        Public Shared ReadOnly Property LogoutOfMyriadRemoteEditServerPromptText() As String
            Get
                Return ResourceManager.GetString("LogoutOfMyriadRemoteEditServerPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Maximum simultaneous users reached - try again later..
        '''</summary>
        Public Shared ReadOnly Property MaxUsersReachedOnRESTryAgainLaterText() As String
            Get
                Return ResourceManager.GetString("MaxUsersReachedOnRESTryAgainLaterText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You may need to restart RES before users can connect..
        '''</summary>
        Public Shared ReadOnly Property MayNeedToRestartRESBeforeUsersCanConnectText() As String
            Get
                Return ResourceManager.GetString("MayNeedToRestartRESBeforeUsersCanConnectText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You may need to restart RES for file location changes to take effect..
        '''</summary>
        Public Shared ReadOnly Property MayNeedToRestartRESForFileLocationChangesToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("MayNeedToRestartRESForFileLocationChangesToTakeEffectText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media file not found.
        '''</summary>
        Public Shared ReadOnly Property MediaFileNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("MediaFileNotFoundErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media item {0} already has up-to-date preview..
        '''</summary>
        Public Shared ReadOnly Property MediaItemValueAlreadyHasUpToDatePreviewText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueAlreadyHasUpToDatePreviewText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media item {0} is currently being converted to preview..
        '''</summary>
        Public Shared ReadOnly Property MediaItemValueCurrentlyBeingConvertedToPreviewText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueCurrentlyBeingConvertedToPreviewText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media item {0} requires a preview file to be created..
        '''</summary>
        Public Shared ReadOnly Property MediaItemValueRequiresPreviewFileCreationText() As String
            Get
                Return ResourceManager.GetString("MediaItemValueRequiresPreviewFileCreationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Missing or Invalid conversion GUID..
        '''</summary>
        Public Shared ReadOnly Property MissingOrInvalidConversionGUIDText() As String
            Get
                Return ResourceManager.GetString("MissingOrInvalidConversionGUIDText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Moving files to the new staging directory failed.
        '''</summary>
        Public Shared ReadOnly Property MovingFilesToTheNewStagingDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("MovingFilesToTheNewStagingDirectoryErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must also specify station ID attributes StationId and ItemType.
        '''</summary>
        Public Shared ReadOnly Property MustAlsoSpecifyStationIdAttributesStationIdAndItemTypeText() As String
            Get
                Return ResourceManager.GetString("MustAlsoSpecifyStationIdAttributesStationIdAndItemTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter a valid address with no spaces.
        '''</summary>
        Public Shared ReadOnly Property MustEnterAValidAddressWithNoSpacesText() As String
            Get
                Return ResourceManager.GetString("MustEnterAValidAddressWithNoSpacesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select a station to connect to..
        '''</summary>
        Public Shared ReadOnly Property MustSelectAStationToConnectToText() As String
            Get
                Return ResourceManager.GetString("MustSelectAStationToConnectToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select a valid Myriad database.
        '''</summary>
        Public Shared ReadOnly Property MustSelectAValidMyriadNewsDatabaseText() As String
            Get
                Return ResourceManager.GetString("MustSelectAValidMyriadNewsDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select a valid database to restrict to..
        '''</summary>
        Public Shared ReadOnly Property MustSelectValidDatabaseToRestrictToText() As String
            Get
                Return ResourceManager.GetString("MustSelectValidDatabaseToRestrictToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Must specify both start Id and end Id..
        '''</summary>
        Public Shared ReadOnly Property MustSpecifyBothStartIdAndEndIdText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyBothStartIdAndEndIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must specify both start year and end year.
        '''</summary>
        Public Shared ReadOnly Property MustSpecifyStartYearAndEndYearText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyStartYearAndEndYearText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere port not within valid range.
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywherePortNotWithinValidRangeText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywherePortNotWithinValidRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere port {0} already in use.
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywherePortValueAlreadyInUseText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywherePortValueAlreadyInUseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere service has been installed.
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywhereServiceHasBeenInstalledText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereServiceHasBeenInstalledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere service has been restarted.
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywhereServiceHasBeenRestartedText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereServiceHasBeenRestartedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere service may not have restarted - try force option..
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywhereServiceMayNotHaveRestartedTryForceOptionText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereServiceMayNotHaveRestartedTryForceOptionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Anywhere service starting - on host {0} and port {1}.
        '''</summary>
        Public Shared ReadOnly Property MyriadAnywhereServiceStartingOnHostPortText() As String
            Get
                Return ResourceManager.GetString("MyriadAnywhereServiceStartingOnHostPortText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Playout Remote Settings.
        '''</summary>
        Public Shared ReadOnly Property MyriadPlayoutRemoteSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutRemoteSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Playout V6 is running in &apos;Multi-station&apos; mode.
        '''</summary>
        Public Shared ReadOnly Property MyriadPlayoutV6RunningInMultiStationModeText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV6RunningInMultiStationModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Playout V6 is running in &apos;Single-station&apos; mode.
        '''</summary>
        Public Shared ReadOnly Property MyriadPlayoutV6RunningInSingleStationModeText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV6RunningInSingleStationModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad Playout V6 via RES or Myriad Anywhere Cloud.
        '''</summary>
        Public Shared ReadOnly Property MyriadPlayoutV6ViaRESOrMyriadAnywhereCloudText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV6ViaRESOrMyriadAnywhereCloudText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Myriad REST API Settings.
        '''</summary>
        Public Shared ReadOnly Property MyriadRESSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadRESSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need permission to edit database settings to call this method..
        '''</summary>
        Public Shared ReadOnly Property NeedPermissionToEditDatabaseSettingsToCallMethodErrorText() As String
            Get
                Return ResourceManager.GetString("NeedPermissionToEditDatabaseSettingsToCallMethodErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New staging directory does not have enough free space to move files..
        '''</summary>
        Public Shared ReadOnly Property NewStagingDirectoryNotEnoughFreeSpaceToMoveFilesErrorText() As String
            Get
                Return ResourceManager.GetString("NewStagingDirectoryNotEnoughFreeSpaceToMoveFilesErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No database is currently open.
        '''</summary>
        Public Shared ReadOnly Property NoDatabaseIsCurrentlyOpenErrorText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseIsCurrentlyOpenErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No file part specified.
        '''</summary>
        Public Shared ReadOnly Property NoFilePartSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoFilePartSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No media file filename specified..
        '''</summary>
        Public Shared ReadOnly Property NoMediaFileFilenameSpecifiedErrorText() As String
            Get
                Return ResourceManager.GetString("NoMediaFileFilenameSpecifiedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Myriad database.
        '''</summary>
        Public Shared ReadOnly Property NoMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoMyriadDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No ranges found for specified destination media item type..
        '''</summary>
        Public Shared ReadOnly Property NoRangesFoundForSpecifiedDestinationMediaItemTypeText() As String
            Get
                Return ResourceManager.GetString("NoRangesFoundForSpecifiedDestinationMediaItemTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No station enabler code - please contact your system administrator for assistance..
        '''</summary>
        Public Shared ReadOnly Property NoStationEnablerCodePleaseContactSystemAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("NoStationEnablerCodePleaseContactSystemAdminForAssistanceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not able to close sessions by other users.
        '''</summary>
        Public Shared ReadOnly Property NotAbleToCloseSessionsByOtherUsersText() As String
            Get
                Return ResourceManager.GetString("NotAbleToCloseSessionsByOtherUsersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not connected to remote system.
        '''</summary>
        Public Shared ReadOnly Property NotConnectedToRemoteSystemText() As String
            Get
                Return ResourceManager.GetString("NotConnectedToRemoteSystemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not entered a valid Override Station Name..
        '''</summary>
        Public Shared ReadOnly Property NotEnteredValidOverrideStationNameText() As String
            Get
                Return ResourceManager.GetString("NotEnteredValidOverrideStationNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not valid destination media item type: {0}..
        '''</summary>
        Public Shared ReadOnly Property NotValidDestinationMediaItemTypeValueText() As String
            Get
                Return ResourceManager.GetString("NotValidDestinationMediaItemTypeValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No URL supplied.
        '''</summary>
        Public Shared ReadOnly Property NoURLSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoURLSuppliedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No user logged in.
        '''</summary>
        Public Shared ReadOnly Property NoUserLoggedInText() As String
            Get
                Return ResourceManager.GetString("NoUserLoggedInText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Columns:.
        '''</summary>
        Public Shared ReadOnly Property NumberColumnsColonText() As String
            Get
                Return ResourceManager.GetString("NumberColumnsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rows:.
        '''</summary>
        Public Shared ReadOnly Property NumberRowsColonText() As String
            Get
                Return ResourceManager.GetString("NumberRowsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your old password is not correct..
        '''</summary>
        Public Shared ReadOnly Property OldPasswordIsNotCorrectErrorText() As String
            Get
                Return ResourceManager.GetString("OldPasswordIsNotCorrectErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &apos;On Air&apos; controller could not be contacted.
        '''</summary>
        Public Shared ReadOnly Property OnAirControllerCouldNotBeContactedText() As String
            Get
                Return ResourceManager.GetString("OnAirControllerCouldNotBeContactedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open API Request to Shutdown&lt;LF&gt;&lt;LF&gt; DON&apos;T PANIC!&lt;LF&gt;This application is being closed due to a request from an external source including, but not limited to, the open API function.&lt;LF&gt;If you (the person in charge at your radio station) has not requested this then there may be an issue with your self hosted infrastructure as GStreamer should be disabled to prevent just such a thing.&lt;LF&gt;&lt;LF&gt;Do not panic as your other stations and sessions running within this application may still be running and you should restart now.&lt;LF&gt;To ensure security and to no longer receive these error messages
        '''please select File Menu, Open API Function Enable GStream and Disable Self Hosted.. 
        '''If there are nay queries regarding your infrastructure of this service that is not possible please raise a support ticket or send a system report
        '''&lt;LF&gt;&lt;box1&gt; [requestedTask]&lt;LF&gt;&lt;requestingDomain&gt;&lt;LF&gt;&lt;serverLocation&gt;&lt;box1&gt;&lt;LF&gt;
        '''.
        '''</summary>
        Public Shared ReadOnly Property OpenApiRequestApplicationShutdown01Text() As String
            Get
                Return ResourceManager.GetString("OpenApiRequestApplicationShutdown01Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opened connection to database {0}.
        '''</summary>
        Public Shared ReadOnly Property OpenedConnectionToDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("OpenedConnectionToDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening connection to database {0}....
        '''</summary>
        Public Shared ReadOnly Property OpeningConnectionToDatabaseValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseValueEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening database {0}....
        '''</summary>
        Public Shared ReadOnly Property OpeningDatabaseItemText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening database {0}.
        '''</summary>
        Public Shared ReadOnly Property OpeningDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening station {0}.
        '''</summary>
        Public Shared ReadOnly Property OpeningStationValueText() As String
            Get
                Return ResourceManager.GetString("OpeningStationValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open REST API Docs via http://{HOSTNAME}:{HTTP REST API Testing Port}?.
        '''</summary>
        Public Shared ReadOnly Property OpenRESTAPIDocsViaHttpRESTAPITestingPortPromptText() As String
            Get
                Return ResourceManager.GetString("OpenRESTAPIDocsViaHttpRESTAPITestingPortPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open a web browser and navigate to http://localhost:6016/api/v1/RemoteControl/Start?host={your-computer-name-here-withot-curley-brackets}.
        '''</summary>
        Public Shared ReadOnly Property OpenWebBrowserNavigateToLocalhostPort6016Text() As String
            Get
                Return ResourceManager.GetString("OpenWebBrowserNavigateToLocalhostPort6016Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Override Station Name:.
        '''</summary>
        Public Shared ReadOnly Property OverrideStationNameColonText() As String
            Get
                Return ResourceManager.GetString("OverrideStationNameColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Playout Remote will connect to whichever station is open. If the radio station is currently closed then Playout Remote will wait for that radio station to be opened..
        '''</summary>
        Public Shared ReadOnly Property PlayoutRemoteWillConnectToWhicheverStationIsOpenText() As String
            Get
                Return ResourceManager.GetString("PlayoutRemoteWillConnectToWhicheverStationIsOpenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Preparing media file {0}.
        '''</summary>
        Public Shared ReadOnly Property PreparingMediaFileValueText() As String
            Get
                Return ResourceManager.GetString("PreparingMediaFileValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Problem starting remote editing/Myriad Anywhere data service. &lt;LF&gt;&lt;LF&gt;Remote editing via REST API is enabled. Port {0} is in use by another application.&lt;LF&gt;&lt;LF&gt;This is used by both Myriad Anywhere and the remote editing service. Please use Myriad REST API Settings to modify the HTTPS data service port.&lt;LF&gt;&lt;LF&gt;If you believe this is incorrect, please quit all other applications on this computer that could use this port.  This includes test web servers etc. You should then be able to restart this application successfully.&lt;LF&gt;&lt;LF&gt;For more assistance please contact your system administrator.
        '''</summary>
        Public Shared ReadOnly Property ProblemStartingRemoteEditingMyriadAnywhereDataServiceText() As String
            Get
                Return ResourceManager.GetString("ProblemStartingRemoteEditingMyriadAnywhereDataServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processed item with {0}.
        '''</summary>
        Public Shared ReadOnly Property ProcessedItemWithValueText() As String
            Get
                Return ResourceManager.GetString("ProcessedItemWithValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing an error occurred.
        '''</summary>
        Public Shared ReadOnly Property ProcessingAnErrorOccurredText() As String
            Get
                Return ResourceManager.GetString("ProcessingAnErrorOccurredText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing did not complete within.
        '''</summary>
        Public Shared ReadOnly Property ProcessingDidNotCompleteWithinText() As String
            Get
                Return ResourceManager.GetString("ProcessingDidNotCompleteWithinText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing exit code does not indicate success..
        '''</summary>
        Public Shared ReadOnly Property ProcessingExitCodeDoesNotIndicateSuccessText() As String
            Get
                Return ResourceManager.GetString("ProcessingExitCodeDoesNotIndicateSuccessText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing item with {0} - output file not found..
        '''</summary>
        Public Shared ReadOnly Property ProcessingItemWithValueOutputFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("ProcessingItemWithValueOutputFileNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing item with {0} - output file zero length..
        '''</summary>
        Public Shared ReadOnly Property ProcessingItemWithValueOutputFileZeroLengthText() As String
            Get
                Return ResourceManager.GetString("ProcessingItemWithValueOutputFileZeroLengthText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Processing with Stereo Tool must be command line version..
        '''</summary>
        Public Shared ReadOnly Property ProcessingWithStereoToolMustBeCommandLineVersionParenthesesText() As String
            Get
                Return ResourceManager.GetString("ProcessingWithStereoToolMustBeCommandLineVersionParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have reached the maximum number of user accounts your IIS connection subscription allows so cannot login.
        '''</summary>
        Public Shared ReadOnly Property ReachedMaxUserAccountsSubscriptionAllowsSoCannotLoginErrorText() As String
            Get
                Return ResourceManager.GetString("ReachedMaxUserAccountsSubscriptionAllowsSoCannotLoginErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading logo for station {0}.
        '''</summary>
        Public Shared ReadOnly Property ReadingLogoForStationValueText() As String
            Get
                Return ResourceManager.GetString("ReadingLogoForStationValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Read liveread scripts.
        '''</summary>
        Public Shared ReadOnly Property ReadLiveReadScriptsText() As String
            Get
                Return ResourceManager.GetString("ReadLiveReadScriptsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Read live read script {0}.
        '''</summary>
        Public Shared ReadOnly Property ReadLiveReadScriptValueText() As String
            Get
                Return ResourceManager.GetString("ReadLiveReadScriptValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rejected request to create new admin user via REST API - login name exists.
        '''</summary>
        Public Shared ReadOnly Property RejectedRequestToCreateNewAdminUserViaRESTAPILoginNameExistsText() As String
            Get
                Return ResourceManager.GetString("RejectedRequestToCreateNewAdminUserViaRESTAPILoginNameExistsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rejected running initial database setup - remote admin not enabled.
        '''</summary>
        Public Shared ReadOnly Property RejectedRunningInitialDatabaseSetupRemoteAdministrationNotEnabledText() As String
            Get
                Return ResourceManager.GetString("RejectedRunningInitialDatabaseSetupRemoteAdministrationNotEnabledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rejected writing liveread script - remote admin not enabled.
        '''</summary>
        Public Shared ReadOnly Property RejectedWriteLiveReadScriptRemoteAdminNotEnabledErrorText() As String
            Get
                Return ResourceManager.GetString("RejectedWriteLiveReadScriptRemoteAdminNotEnabledErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote Access 2.
        '''</summary>
        Public Shared ReadOnly Property RemoteAccess2Text() As String
            Get
                Return ResourceManager.GetString("RemoteAccess2Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote Access.
        '''</summary>
        Public Shared ReadOnly Property RemoteAccessText() As String
            Get
                Return ResourceManager.GetString("RemoteAccessText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote admin features not enabled.
        '''</summary>
        Public Shared ReadOnly Property RemoteAdminFeaturesNotEnabledErrorText() As String
            Get
                Return ResourceManager.GetString("RemoteAdminFeaturesNotEnabledErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote administration features are not enabled for this station.
        '''</summary>
        Public Shared ReadOnly Property RemoteAdministrationFeaturesAreNotEnabledForThisStation() As String
            Get
                Return ResourceManager.GetString("RemoteAdministrationFeaturesAreNotEnabledForThisStation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote connection.
        '''</summary>
        Public Shared ReadOnly Property RemoteConnectionText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote shutdown request.
        '''</summary>
        Public Shared ReadOnly Property RemoteShutdownRequestText() As String
            Get
                Return ResourceManager.GetString("RemoteShutdownRequestText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Removing connection due to timeout.
        '''</summary>
        Public Shared ReadOnly Property RemovingConnectionDueToTimeoutText() As String
            Get
                Return ResourceManager.GetString("RemovingConnectionDueToTimeoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Removing connection {0} from the connection list.
        '''</summary>
        Public Shared ReadOnly Property RemovingConnectionValueText() As String
            Get
                Return ResourceManager.GetString("RemovingConnectionValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Removing existing media file to replace with new recording..
        '''</summary>
        Public Shared ReadOnly Property RemovingExistingMediaFileToReplaceWithNewRecordingErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingExistingMediaFileToReplaceWithNewRecordingErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reported application version: {0}.
        '''</summary>
        Public Shared ReadOnly Property ReportedClientVersionValueText() As String
            Get
                Return ResourceManager.GetString("ReportedClientVersionValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Requested media ID part in format.
        '''</summary>
        Public Shared ReadOnly Property RequestedMediaIdPartInFormatText() As String
            Get
                Return ResourceManager.GetString("RequestedMediaIdPartInFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Requested Media Item Filename: {0}.
        '''</summary>
        Public Shared ReadOnly Property RequestedMediaItemFilenameText() As String
            Get
                Return ResourceManager.GetString("RequestedMediaItemFilenameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Requesting the application version.
        '''</summary>
        Public Shared ReadOnly Property RequestingTheApplicationVersionText() As String
            Get
                Return ResourceManager.GetString("RequestingTheApplicationVersionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Request to validate platform account rejected.
        '''</summary>
        Public Shared ReadOnly Property RequestToValidateBroadcastDotRadioAccountRejectedErrorText() As String
            Get
                Return ResourceManager.GetString("RequestToValidateBroadcastDotRadioAccountRejectedErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Re-run port configuration process. You may need to restart RES..
        '''</summary>
        Public Shared ReadOnly Property ReRunPortConfigurationProcessMayNeedToRestartRESPromptText() As String
            Get
                Return ResourceManager.GetString("ReRunPortConfigurationProcessMayNeedToRestartRESPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Restart of tunnel app service, may temprarily close connections.
        '''</summary>
        Public Shared ReadOnly Property RestartTunnelAppServicelTemporarilyCloseConnectionsPromptText() As String
            Get
                Return ResourceManager.GetString("RestartTunnelAppServicelTemporarilyCloseConnectionsPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to REST download of media item {0} audio.
        '''</summary>
        Public Shared ReadOnly Property RESTDownloadOfMediaItem0AudioText() As String
            Get
                Return ResourceManager.GetString("RESTDownloadOfMediaItem0AudioText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to REST download of media peak file {0} audio.
        '''</summary>
        Public Shared ReadOnly Property RESTDownloadOfMediaPeakFile0AudioText() As String
            Get
                Return ResourceManager.GetString("RESTDownloadOfMediaPeakFile0AudioText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Retrying connection to {0}.
        '''</summary>
        Public Shared ReadOnly Property RetryingConnectionToItemText() As String
            Get
                Return ResourceManager.GetString("RetryingConnectionToItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Revoked user token via REST API.
        '''</summary>
        Public Shared ReadOnly Property RevokedUserTokenViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("RevokedUserTokenViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running config tool to enable new Myriad Anywhere connections at {0}.
        '''</summary>
        Public Shared ReadOnly Property RunningConfigToolToEnableNewMyriadAnywhereConnectionsAtUrlText() As String
            Get
                Return ResourceManager.GetString("RunningConfigToolToEnableNewMyriadAnywhereConnectionsAtUrlText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running the tunnel app service tool to force the service to restart..
        '''</summary>
        Public Shared ReadOnly Property RunningTheTunnelAppServiceToolToForceTheServiceToRestartErrorText() As String
            Get
                Return ResourceManager.GetString("RunningTheTunnelAppServiceToolToForceTheServiceToRestartErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running the tunnel app service tool to restart the service..
        '''</summary>
        Public Shared ReadOnly Property RunningTheTunnelAppServiceToolToRestartTheServiceErrorText() As String
            Get
                Return ResourceManager.GetString("RunningTheTunnelAppServiceToolToRestartTheServiceErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running the tunnel app service tool to stop the service.
        '''</summary>
        Public Shared ReadOnly Property RunningTheTunnelAppServiceToolToStopTheServiceText() As String
            Get
                Return ResourceManager.GetString("RunningTheTunnelAppServiceToolToStopTheServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running the tunnel app service tool to uninstall the service.
        '''</summary>
        Public Shared ReadOnly Property RunningTheTunnelAppServiceToolToUninstallTheServiceText() As String
            Get
                Return ResourceManager.GetString("RunningTheTunnelAppServiceToolToUninstallTheServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Running tunnel app service tool to start service..
        '''</summary>
        Public Shared ReadOnly Property RunningTunnelAppServiceToolToStartServiceErrorText() As String
            Get
                Return ResourceManager.GetString("RunningTunnelAppServiceToolToStartServiceErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save live read script {0}.
        '''</summary>
        Public Shared ReadOnly Property SaveLiveReadScriptValueText() As String
            Get
                Return ResourceManager.GetString("SaveLiveReadScriptValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select connection:.
        '''</summary>
        Public Shared ReadOnly Property SelectConnectionText() As String
            Get
                Return ResourceManager.GetString("SelectConnectionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Selected location: {0}.
        '''</summary>
        Public Shared ReadOnly Property SelectedLocationValueText() As String
            Get
                Return ResourceManager.GetString("SelectedLocationValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select Staging Directory.
        '''</summary>
        Public Shared ReadOnly Property SelectStagingDirectoryText() As String
            Get
                Return ResourceManager.GetString("SelectStagingDirectoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select the file to run.
        '''</summary>
        Public Shared ReadOnly Property SelectTheFileToRunText() As String
            Get
                Return ResourceManager.GetString("SelectTheFileToRunText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sent media item audio {0}.
        '''</summary>
        Public Shared ReadOnly Property SentMediaItemAudioText() As String
            Get
                Return ResourceManager.GetString("SentMediaItemAudioText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sent media item file {0}.
        '''</summary>
        Public Shared ReadOnly Property SentMediaItemFileText() As String
            Get
                Return ResourceManager.GetString("SentMediaItemFileText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Server is running.
        '''</summary>
        Public Shared ReadOnly Property ServerIsRunningText() As String
            Get
                Return ResourceManager.GetString("ServerIsRunningText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to (session ended).
        '''</summary>
        Public Shared ReadOnly Property SessionEndedParenthesesText() As String
            Get
                Return ResourceManager.GetString("SessionEndedParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Session started.
        '''</summary>
        Public Shared ReadOnly Property SessionStartedText() As String
            Get
                Return ResourceManager.GetString("SessionStartedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set stream URL for contact via REST API.
        '''</summary>
        Public Shared ReadOnly Property SetStreamURLForContactViaRESTAPIText() As String
            Get
                Return ResourceManager.GetString("SetStreamURLForContactViaRESTAPIText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Clock.
        '''</summary>
        Public Shared ReadOnly Property ShowClockText() As String
            Get
                Return ResourceManager.GetString("ShowClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Dashboard.
        '''</summary>
        Public Shared ReadOnly Property ShowDashboardText() As String
            Get
                Return ResourceManager.GetString("ShowDashboardText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Favourites.
        '''</summary>
        Public Shared ReadOnly Property ShowFavouritesText() As String
            Get
                Return ResourceManager.GetString("ShowFavouritesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Large Style Volume Controls.
        '''</summary>
        Public Shared ReadOnly Property ShowLargeStyleVolumeControlsText() As String
            Get
                Return ResourceManager.GetString("ShowLargeStyleVolumeControlsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Log.
        '''</summary>
        Public Shared ReadOnly Property ShowLogText() As String
            Get
                Return ResourceManager.GetString("ShowLogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Media Players (Myriad Playout V6 Remote Pro only).
        '''</summary>
        Public Shared ReadOnly Property ShowMediaPlayersMyriadPlayoutV6RemoteProOnlyText() As String
            Get
                Return ResourceManager.GetString("ShowMediaPlayersMyriadPlayoutV6RemoteProOnlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Media Players.
        '''</summary>
        Public Shared ReadOnly Property ShowMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("ShowMediaPlayersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show SmartInfo.
        '''</summary>
        Public Shared ReadOnly Property ShowSmartInfoText() As String
            Get
                Return ResourceManager.GetString("ShowSmartInfoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show Volume Controls (Myriad Playout V6 Remote Pro only).
        '''</summary>
        Public Shared ReadOnly Property ShowVolumeControlsMyriadPlayoutV6RemoteProOnlyParenthesesText() As String
            Get
                Return ResourceManager.GetString("ShowVolumeControlsMyriadPlayoutV6RemoteProOnlyParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Show VU Meters.
        '''</summary>
        Public Shared ReadOnly Property ShowVUMetersText() As String
            Get
                Return ResourceManager.GetString("ShowVUMetersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Are you sure you {0} to this computer?.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferAreYouSureYou0ToThisComputerPromptText() As String
            Get
                Return ResourceManager.GetString("SmartTransferAreYouSureYou0ToThisComputerPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Currently no station On-Air-Controller on this computer..
        '''</summary>
        Public Shared ReadOnly Property SmartTransferCurrentlyNoStationOACText() As String
            Get
                Return ResourceManager.GetString("SmartTransferCurrentlyNoStationOACText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Incompatible version.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferIncompatibleVersionErrorText() As String
            Get
                Return ResourceManager.GetString("SmartTransferIncompatibleVersionErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Local station alreay has OAC - remote computer doesn&apos;t.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferLocalAlreadyHasOACRemoteDoesntText() As String
            Get
                Return ResourceManager.GetString("SmartTransferLocalAlreadyHasOACRemoteDoesntText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] No locations configured.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferNoLocationsConfiguredText() As String
            Get
                Return ResourceManager.GetString("SmartTransferNoLocationsConfiguredText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Already on a different station on remote computer.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRemoteAlreadyOACDifferentStationText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRemoteAlreadyOACDifferentStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Remote computer has incorrect database.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRemoteComputerIncorrectDatabaseText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRemoteComputerIncorrectDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Remote computer station change failed.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRemoteComputerStationChangeFailedText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRemoteComputerStationChangeFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Remote failed to change - in &apos;Set Playback Running ON&apos; mode.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRemoteFailedToChangeSetPlaybackRunningText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRemoteFailedToChangeSetPlaybackRunningText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Request for change mode - check correct log location.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRequestChangeModeCorrectLogLocationText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRequestChangeModeCorrectLogLocationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Requesting change to Standby mode.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRequestingChangeToStandbyModeText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRequestingChangeToStandbyModeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] Requesting station change.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferRequestingStationChangeText() As String
            Get
                Return ResourceManager.GetString("SmartTransferRequestingStationChangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to [Smart Transfer] You must have OAC before transfer to another computer.
        '''</summary>
        Public Shared ReadOnly Property SmartTransferYouMustHaveOACBeforeTransferToAnotherComputerText() As String
            Get
                Return ResourceManager.GetString("SmartTransferYouMustHaveOACBeforeTransferToAnotherComputerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Staging directory drive {0} is not ready.
        '''</summary>
        Public Shared ReadOnly Property StagingDirectoryDriveValueIsNotReadyText() As String
            Get
                Return ResourceManager.GetString("StagingDirectoryDriveValueIsNotReadyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Staging directory must be a on a fixed local drive.
        '''</summary>
        Public Shared ReadOnly Property StagingDirectoryMustBeAOnAFixedLocalDriveText() As String
            Get
                Return ResourceManager.GetString("StagingDirectoryMustBeAOnAFixedLocalDriveText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Started remote engine.
        '''</summary>
        Public Shared ReadOnly Property StartedRemoteEngineText() As String
            Get
                Return ResourceManager.GetString("StartedRemoteEngineText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Starting remote engine....
        '''</summary>
        Public Shared ReadOnly Property StartingRemoteEngineEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingRemoteEngineEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station enabler code needs to be enabled to allow remote connections. Contact your Sys Admin for assistance.
        '''</summary>
        Public Shared ReadOnly Property StationEnablerCodeNeedsToBeEnabledAllowRemoteConnectionsContactYourSysAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNeedsToBeEnabledAllowRemoteConnectionsContactYourSysAdminForAss" &
                        "istanceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station enabler code needs to be enabled for Myriad Anywhere Cloud. Contact your Sys Admin for assistance..
        '''</summary>
        Public Shared ReadOnly Property StationEnablerCodeNeedsToBeEnabledForAnywhereCloudContactYourSysAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNeedsToBeEnabledForAnywhereCloudContactYourSysAdminForAssistan" &
                        "ceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station enabler code needs to be enabled for Myriad Anywhere SelfHosted. Contact your Sys Admin for assistance.
        '''</summary>
        Public Shared ReadOnly Property StationEnablerCodeNeedsToBeEnabledForAnywhereSelfHostedContactYourSysAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNeedsToBeEnabledForAnywhereSelfHostedContactYourSysAdminForAss" &
                        "istanceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station enabler code needs to be enabled for Playout Remote. Contact your Sys Admin for assistance.
        '''</summary>
        Public Shared ReadOnly Property StationEnablerCodeNeedsToBeEnabledForPlayoutRemoteContactSysAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("StationEnablerCodeNeedsToBeEnabledForPlayoutRemoteContactSysAdminForAssistanceTe" &
                        "xt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station enabler has expired - please contact your system administrator for assistance..
        '''</summary>
        Public Shared ReadOnly Property StationEnablerHasExpiredPleaseContactSystemAdminForAssistanceText() As String
            Get
                Return ResourceManager.GetString("StationEnablerHasExpiredPleaseContactSystemAdminForAssistanceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station ID:.
        '''</summary>
        Public Shared ReadOnly Property StationIDColonText() As String
            Get
                Return ResourceManager.GetString("StationIDColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station is a split station.
        '''</summary>
        Public Shared ReadOnly Property StationIsASplitStationText() As String
            Get
                Return ResourceManager.GetString("StationIsASplitStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Stereo Tool key:.
        '''</summary>
        Public Shared ReadOnly Property StereoToolKeyText() As String
            Get
                Return ResourceManager.GetString("StereoToolKeyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Testing connection due to possible timeout.
        '''</summary>
        Public Shared ReadOnly Property TestingConnectionDueToPossibleTimeoutText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionDueToPossibleTimeoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to That session could not be found - maybe it was ended by another user?.
        '''</summary>
        Public Shared ReadOnly Property ThatSessionCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("ThatSessionCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to That user already exists.
        '''</summary>
        Public Shared ReadOnly Property ThatUserAlreadyExistsErrorText() As String
            Get
                Return ResourceManager.GetString("ThatUserAlreadyExistsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The Myriad Anywhere service has been uninstalled.
        '''</summary>
        Public Shared ReadOnly Property TheMyriadAnywhereServiceHasBeenUninstalledText() As String
            Get
                Return ResourceManager.GetString("TheMyriadAnywhereServiceHasBeenUninstalledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are {0} users connected - close this application?.
        '''</summary>
        Public Shared ReadOnly Property ThereAreValueUserConnectedCloseAppPromptText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueUserConnectedCloseAppPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There is 1 user connected - close this application?.
        '''</summary>
        Public Shared ReadOnly Property ThereIs1UserConnectedCloseAppPromptText() As String
            Get
                Return ResourceManager.GetString("ThereIs1UserConnectedCloseAppPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The staging directory cannot be empty..
        '''</summary>
        Public Shared ReadOnly Property TheStagingDirectoryCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("TheStagingDirectoryCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This station does not have an On Air Controller..
        '''</summary>
        Public Shared ReadOnly Property ThisStationDoesNotHaveAnOnAirControllerErrorText() As String
            Get
                Return ResourceManager.GetString("ThisStationDoesNotHaveAnOnAirControllerErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Too many requests - full details is limited to once call per 60 seconds.
        '''</summary>
        Public Shared ReadOnly Property TooManyRequestsFullDetailsIsLimitedToOneCallPer60SecondsText() As String
            Get
                Return ResourceManager.GetString("TooManyRequestsFullDetailsIsLimitedToOneCallPer60SecondsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Transport file not found in cache.
        '''</summary>
        Public Shared ReadOnly Property TransportFileNotFoundInCacheText() As String
            Get
                Return ResourceManager.GetString("TransportFileNotFoundInCacheText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uninstall tunnel app service, will stop remote connections.
        '''</summary>
        Public Shared ReadOnly Property UninstallTunnelAppServiceWillStopRemoteConnectionsPromptText() As String
            Get
                Return ResourceManager.GetString("UninstallTunnelAppServiceWillStopRemoteConnectionsPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uploaded file was not found..
        '''</summary>
        Public Shared ReadOnly Property UploadedFileWasNotFoundText() As String
            Get
                Return ResourceManager.GetString("UploadedFileWasNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Uploading media file to media ID {0}.
        '''</summary>
        Public Shared ReadOnly Property UploadingMediaFileToMediaIdValueText() As String
            Get
                Return ResourceManager.GetString("UploadingMediaFileToMediaIdValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Upload of media file {0} failed..
        '''</summary>
        Public Shared ReadOnly Property UploadOfMediaFileValueFailedText() As String
            Get
                Return ResourceManager.GetString("UploadOfMediaFileValueFailedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User account no correct permissions to access Myriad remotely - please contact system admin.
        '''</summary>
        Public Shared ReadOnly Property UserAccountNoCorrectPermissionsToAccessMyriadRemotelyContactSysAdminErrorText() As String
            Get
                Return ResourceManager.GetString("UserAccountNoCorrectPermissionsToAccessMyriadRemotelyContactSysAdminErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to delete media file..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToDeleteMediaItemText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToDeleteMediaItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit database settings so cannot empty recycle bin..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditDatabaseSettingsSoCannotEmptyRecycleBinText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditDatabaseSettingsSoCannotEmptyRecycleBinText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit media items in this range..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditMediaItemsInRangeText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditMediaItemsInRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit media item {0}.
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditMediaItemValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit source or destination media item..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditSourceOrDestinationMediaItemText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditSourceOrDestinationMediaItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit the destination media item..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditTheDestinationMediaItemText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditTheDestinationMediaItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit users so cannot search by IP address..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditUsersSoCannotSearchByIPAddressText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditUsersSoCannotSearchByIPAddressText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to edit users so cannot update their stream info..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToEditUsersSoCannotUpdateTheirStreamInfoText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToEditUsersSoCannotUpdateTheirStreamInfoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to import media packs..
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToImportMediaPacksText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToImportMediaPacksText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User does not have permission to open station {0}.
        '''</summary>
        Public Shared ReadOnly Property UserDoesNotHavePermissionToOpenStationValueText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToOpenStationValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User failed to change password -  old password not correct.
        '''</summary>
        Public Shared ReadOnly Property UserFailedToChangePasswordOldPasswordNotCorrectErrorText() As String
            Get
                Return ResourceManager.GetString("UserFailedToChangePasswordOldPasswordNotCorrectErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Username and/or password do not match any user accounts..
        '''</summary>
        Public Shared ReadOnly Property UsernameAndPasswordDoNotMatchAnyUserAccountsErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameAndPasswordDoNotMatchAnyUserAccountsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User no permission to edit tokens for other users..
        '''</summary>
        Public Shared ReadOnly Property UserNoPermissionToEditTokensForOtherUsersText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionToEditTokensForOtherUsersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User successfully changed their password..
        '''</summary>
        Public Shared ReadOnly Property UserSuccessfullyChangedTheirPasswordText() As String
            Get
                Return ResourceManager.GetString("UserSuccessfullyChangedTheirPasswordText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to User {0} is closing their other session..
        '''</summary>
        Public Shared ReadOnly Property UserValueIsClosingTheirOtherSessionText() As String
            Get
                Return ResourceManager.GetString("UserValueIsClosingTheirOtherSessionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Error: Could not find X509 certificate. Create one now?.
        '''</summary>
        Public Shared ReadOnly Property ValueCouldNotFindX509CertificateCreateOneNowPromptText() As String
            Get
                Return ResourceManager.GetString("ValueCouldNotFindX509CertificateCreateOneNowPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} - Disconnected (session duration: {1}).
        '''</summary>
        Public Shared ReadOnly Property ValueDisconnectedSessionDurationValueText() As String
            Get
                Return ResourceManager.GetString("ValueDisconnectedSessionDurationValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Verifying all cloud stations completed.
        '''</summary>
        Public Shared ReadOnly Property VerifyingAllCloudStationsCompletedText() As String
            Get
                Return ResourceManager.GetString("VerifyingAllCloudStationsCompletedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Verifying all cloud stations exist in database ({0}).
        '''</summary>
        Public Shared ReadOnly Property VerifyingAllCloudStationsExistInDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("VerifyingAllCloudStationsExistInDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voice + Link processing args must contain %1% to specify input..
        '''</summary>
        Public Shared ReadOnly Property VoiceLinkProcessingArgsMustContain1ToSpecifyInputText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProcessingArgsMustContain1ToSpecifyInputText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voice + Link processing args must contain %2% to specify output..
        '''</summary>
        Public Shared ReadOnly Property VoiceLinkProcessingArgsMustContain2ToSpecifyOutputText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProcessingArgsMustContain2ToSpecifyOutputText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voice + Link processing file not found..
        '''</summary>
        Public Shared ReadOnly Property VoiceLinkProcessingFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProcessingFileNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voice + Link processing skipped for item - as Opus audio files cannot be processed..
        '''</summary>
        Public Shared ReadOnly Property VoiceLinkProcessingSkippedForItemAsOpusCannotBeProcessedText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProcessingSkippedForItemAsOpusCannotBeProcessedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Voice + Link processing....
        '''</summary>
        Public Shared ReadOnly Property VoiceLinkProcessingText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkProcessingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to VU Meter Connection:.
        '''</summary>
        Public Shared ReadOnly Property VUMeterConnectionColonText() As String
            Get
                Return ResourceManager.GetString("VUMeterConnectionColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning - no news CMS publishing app was found in {0}.
        '''</summary>
        Public Shared ReadOnly Property WarningNoNewsCmsPublishingAppWasFoundInValueText() As String
            Get
                Return ResourceManager.GetString("WarningNoNewsCmsPublishingAppWasFoundInValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to When starting - ask user to choose a single connection from list.
        '''</summary>
        Public Shared ReadOnly Property WhenStartingAskUserToChooseSingleConnectionFromListText() As String
            Get
                Return ResourceManager.GetString("WhenStartingAskUserToChooseSingleConnectionFromListText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to When starting - attempt to connect to all connections in list.
        '''</summary>
        Public Shared ReadOnly Property WhenStartingAttemptToConnectToAllConnectionsInListText() As String
            Get
                Return ResourceManager.GetString("WhenStartingAttemptToConnectToAllConnectionsInListText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You are not connected to a remote computer.
        '''</summary>
        Public Shared ReadOnly Property YouAreNotConnectedToRemoteComputerText() As String
            Get
                Return ResourceManager.GetString("YouAreNotConnectedToRemoteComputerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot change your password - you must contact your system administrator..
        '''</summary>
        Public Shared ReadOnly Property YouCannotChangeYourPasswordText() As String
            Get
                Return ResourceManager.GetString("YouCannotChangeYourPasswordText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter/Add at least one connection..
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterAddAtLeastOneConnectionText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAddAtLeastOneConnectionText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Description under:.
        '''</summary>
        Public Shared ReadOnly Property DescriptionUnderColon() As String
            Get
                Return ResourceManager.GetString("DescriptionUnderColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Devices:.
        '''</summary>
        Public Shared ReadOnly Property DevicesColon() As String
            Get
                Return ResourceManager.GetString("DevicesColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Server address:.
        '''</summary>
        Public Shared ReadOnly Property ServerAddressColon() As String
            Get
                Return ResourceManager.GetString("ServerAddressColon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Server address watermark.
        '''</summary>
        Public Shared ReadOnly Property ServerAddressWatermark() As String
            Get
                Return ResourceManager.GetString("ServerAddressWatermark", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
