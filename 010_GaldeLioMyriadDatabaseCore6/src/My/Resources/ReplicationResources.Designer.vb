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

        '''<summary>
        '''  Looks up a localized string similar to Artist groups replication hint.
        '''</summary>
        Public Shared ReadOnly Property ArtistGroupsReplicationHintText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupsReplicationHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Artist groups replication TT.
        '''</summary>
        Public Shared ReadOnly Property ArtistGroupsReplicationTT() As String
            Get
                Return ResourceManager.GetString("ArtistGroupsReplicationTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Artist groups replication.
        '''</summary>
        Public Shared ReadOnly Property ArtistGroupsReplicationText() As String
            Get
                Return ResourceManager.GetString("ArtistGroupsReplicationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database settings replication hint.
        '''</summary>
        Public Shared ReadOnly Property DatabaseSettingsReplicationHintText() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingsReplicationHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database settings replication TT.
        '''</summary>
        Public Shared ReadOnly Property DatabaseSettingsReplicationTT() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingsReplicationTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Database type settings replication.
        '''</summary>
        Public Shared ReadOnly Property DatabaseTypeSettingsReplicationText() As String
            Get
                Return ResourceManager.GetString("DatabaseTypeSettingsReplicationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Directory items replication hint.
        '''</summary>
        Public Shared ReadOnly Property DirectoryItemsReplicationHintText() As String
            Get
                Return ResourceManager.GetString("DirectoryItemsReplicationHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Directory settings replication hint.
        '''</summary>
        Public Shared ReadOnly Property DirectorySettingsReplicationHintText() As String
            Get
                Return ResourceManager.GetString("DirectorySettingsReplicationHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Directory type item list replication.
        '''</summary>
        Public Shared ReadOnly Property DirectoryTypeItemListReplicationText() As String
            Get
                Return ResourceManager.GetString("DirectoryTypeItemListReplicationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Directory type replication TT.
        '''</summary>
        Public Shared ReadOnly Property DirectoryTypeReplicationTT() As String
            Get
                Return ResourceManager.GetString("DirectoryTypeReplicationTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Directory type settings replication.
        '''</summary>
        Public Shared ReadOnly Property DirectoryTypeSettingsReplicationText() As String
            Get
                Return ResourceManager.GetString("DirectoryTypeSettingsReplicationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate all media.
        '''</summary>
        Public Shared ReadOnly Property ReplicateAllMediaText() As String
            Get
                Return ResourceManager.GetString("ReplicateAllMediaText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate list changed media only.
        '''</summary>
        Public Shared ReadOnly Property ReplicateList_ChangedMediaOnly() As String
            Get
                Return ResourceManager.GetString("ReplicateList_ChangedMediaOnly", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate media detail.
        '''</summary>
        Public Shared ReadOnly Property ReplicateMediaDetailText() As String
            Get
                Return ResourceManager.GetString("ReplicateMediaDetailText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate media hint.
        '''</summary>
        Public Shared ReadOnly Property ReplicateMediaHintText() As String
            Get
                Return ResourceManager.GetString("ReplicateMediaHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate media TT.
        '''</summary>
        Public Shared ReadOnly Property ReplicateMediaTT() As String
            Get
                Return ResourceManager.GetString("ReplicateMediaTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate schedule hint.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduleHintText() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduleHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate schedule log TT.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduleLogTT() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduleLogTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate schedule TT.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduleTT() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduleTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate schedule.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduleText() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduleText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate scheduled log hint.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduledLogHintText() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduledLogHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate scheduled log.
        '''</summary>
        Public Shared ReadOnly Property ReplicateScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ReplicateScheduledLogText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Replicate specified media only.
        '''</summary>
        Public Shared ReadOnly Property ReplicateSpecifiedMediaOnlyText() As String
            Get
                Return ResourceManager.GetString("ReplicateSpecifiedMediaOnlyText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Start at media.
        '''</summary>
        Public Shared ReadOnly Property StartAtMediaText() As String
            Get
                Return ResourceManager.GetString("StartAtMediaText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Station settings replication hint.
        '''</summary>
        Public Shared ReadOnly Property StationSettingsReplicationHintText() As String
            Get
                Return ResourceManager.GetString("StationSettingsReplicationHintText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Station settings replication TT.
        '''</summary>
        Public Shared ReadOnly Property StationSettingsReplicationTT() As String
            Get
                Return ResourceManager.GetString("StationSettingsReplicationTT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Station settings replication.
        '''</summary>
        Public Shared ReadOnly Property StationSettingsReplicationText() As String
            Get
                Return ResourceManager.GetString("StationSettingsReplicationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to To media.
        '''</summary>
        Public Shared ReadOnly Property ToMediaText() As String
            Get
                Return ResourceManager.GetString("ToMediaText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to What do you want to replicate.
        '''</summary>
        Public Shared ReadOnly Property WhatDoYouWantToReplicateText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToReplicateText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
