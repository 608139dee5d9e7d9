Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class ReplicationResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.ReplicationResources", GetType(ReplicationResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property ClUtilityReplicationAddressErrorText() As String
            Get
                Return ResourceManager.GetString("ClUtilityReplicationAddressErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToRemoteDatabaseText() As String
            Get
                Return ResourceManager.GetString("ConnectingToRemoteDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteAddressErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteAddressErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteAddressValueFailedWithResponseText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteAddressValueFailedWithResponseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToRemoteSystemViaProfile0FailedWithResponse1Text() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToRemoteSystemViaProfile0FailedWithResponse1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenDatabaseAtRemoteLocationFailedWithResponseText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenDatabaseAtRemoteLocationFailedWithResponseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadUsersSecurityPermissionsFailedWithResponseErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadUsersSecurityPermissionsFailedWithResponseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateMatchingLocalStationToolTipText() As String
            Get
                Return ResourceManager.GetString("CreateMatchingLocalStationToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateMatchingRemoteStationToolTipText() As String
            Get
                Return ResourceManager.GetString("CreateMatchingRemoteStationToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadThisHourFromRemoteStationMenuText() As String
            Get
                Return ResourceManager.GetString("DownloadThisHourFromRemoteStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadThisItemFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("DownloadThisItemFromRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditStationReferenceToolTipText() As String
            Get
                Return ResourceManager.GetString("EditStationReferenceToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableForFullBidirectionalReplicationText() As String
            Get
                Return ResourceManager.GetString("EnableForFullBidirectionalReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitLocalDatabaseNotConfiguredToSupportSynchronisationToEnableTickStoreAdditionalInfoText() As String
            Get
                Return ResourceManager.GetString("ExitLocalDatabaseNotConfiguredToSupportSynchronisationToEnableTickStoreAdditionalI" & _
                        "nfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitLocalSecurityDatabaseNotConfiguredToSupportSynchronisationTickStoreAdditionalInfoToAllowReplicationText() As String
            Get
                Return ResourceManager.GetString("ExitLocalSecurityDatabaseNotConfiguredToSupportSynchronisationTickStoreAdditionalI" & _
                        "nfoToAllowReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitSpecifiedConnection0NotEnabledForFullReplicationText() As String
            Get
                Return ResourceManager.GetString("ExitSpecifiedConnection0NotEnabledForFullReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalDatabaseNotConfiguredToSupportSynchronisationDoYouWantStoreAdditionalInfoSettingEnabledForYouPromptText() As String
            Get
                Return ResourceManager.GetString("LocalDatabaseNotConfiguredToSupportSynchronisationDoYouWantStoreAdditionalInfoSett" & _
                        "ingEnabledForYouPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalSecurityDatabaseNotConfiguredToSupportSynchronisationDoYouWantStoreAdditionalInfoSettingEnabledForYouPromptText() As String
            Get
                Return ResourceManager.GetString("LocalSecurityDatabaseNotConfiguredToSupportSynchronisationDoYouWantStoreAdditionalI" & _
                        "nfoSettingEnabledForYouPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalStationText() As String
            Get
                Return ResourceManager.GetString("LocalStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MissingLocalStationReferenceErrorText() As String
            Get
                Return ResourceManager.GetString("MissingLocalStationReferenceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustTurnOnOptionToStoreAdditionalInformationToAllowDatabaseToBeReplicatedText() As String
            Get
                Return ResourceManager.GetString("MustTurnOnOptionToStoreAdditionalInformationToAllowDatabaseToBeReplicatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeedToEnableDatabaseSettingsOptionToAllowReplicationText() As String
            Get
                Return ResourceManager.GetString("NeedToEnableDatabaseSettingsOptionToAllowReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRemoteConnectionsForRemoteBrowsingText() As String
            Get
                Return ResourceManager.GetString("NoRemoteConnectionsForRemoteBrowsingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRemotesInDatabaseSettingsAllowFullReplicationText() As String
            Get
                Return ResourceManager.GetString("NoRemotesInDatabaseSettingsAllowFullReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyItemsChangedSinceLastManualReplicationText() As String
            Get
                Return ResourceManager.GetString("OnlyItemsChangedSinceLastManualReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteOptionMediaBrowsingText() As String
            Get
                Return ResourceManager.GetString("RemoteOptionMediaBrowsingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteReplicationOptionText() As String
            Get
                Return ResourceManager.GetString("RemoteReplicationOptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoteStationText() As String
            Get
                Return ResourceManager.GetString("RemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateItemsWindowTitleText() As String
            Get
                Return ResourceManager.GetString("ReplicateItemsWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateText() As String
            Get
                Return ResourceManager.GetString("ReplicateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateThisItemText() As String
            Get
                Return ResourceManager.GetString("ReplicateThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicateThisItemToFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("ReplicateThisItemToFromRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationMatchedStationsText() As String
            Get
                Return ResourceManager.GetString("ReplicationMatchedStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationStationMatchingCaptionText() As String
            Get
                Return ResourceManager.GetString("ReplicationStationMatchingCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationStationMatchingDescriptionText() As String
            Get
                Return ResourceManager.GetString("ReplicationStationMatchingDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationUnmatchedLocalStationsText() As String
            Get
                Return ResourceManager.GetString("ReplicationUnmatchedLocalStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationUnmatchedRemoteStationsText() As String
            Get
                Return ResourceManager.GetString("ReplicationUnmatchedRemoteStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectDownloadItemsFromRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SelectDownloadItemsFromRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectUploadItemsToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("SelectUploadItemsToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingUpReplicationEllipsisText() As String
            Get
                Return ResourceManager.GetString("SettingUpReplicationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThereAreNoSuitableRemotesConfiguredInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSuitableRemotesConfiguredInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToReplicateSettingsDownloadOrUploadOnlyText() As String
            Get
                Return ResourceManager.GetString("ToReplicateSettingsDownloadOrUploadOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadThisHourToRemoteStationMenuText() As String
            Get
                Return ResourceManager.GetString("UploadThisHourToRemoteStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadThisItemToRemoteStationText() As String
            Get
                Return ResourceManager.GetString("UploadThisItemToRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyReplicateScheduledLogForOneStationAtTimeErrorText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyReplicateScheduledLogForOneStationAtTimeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneTypeItemToReplicateWithRemoteStationText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneTypeItemToReplicateWithRemoteStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDatabaseConnectionToUseForThisReplicationText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDatabaseConnectionToUseForThisReplicationText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
