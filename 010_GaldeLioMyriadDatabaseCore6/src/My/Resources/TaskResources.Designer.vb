Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TaskResources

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.TaskResources", GetType(TaskResources).Assembly)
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

        Public Shared ReadOnly Property AddingMyriadTaskColon0Text() As String
            Get
                Return ResourceManager.GetString("AddingMyriadTaskColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddTaskText() As String
            Get
                Return ResourceManager.GetString("AddTaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllDefaultTasksAreAlreadyInDatabaseText() As String
            Get
                Return ResourceManager.GetString("AllDefaultTasksAreAlreadyInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllLinksFrom0To1Text() As String
            Get
                Return ResourceManager.GetString("AllLinksFrom0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowTasksToBeManuallyStartedViaMyriadMonitorRESTOpenApiText() As String
            Get
                Return ResourceManager.GetString("AllowTasksToBeManuallyStartedViaMyriadMonitorRESTOpenApiText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToCopyOneOrMoreHoursFromAStationLogTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToCopyOneOrMoreHoursFromAStationLogTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToDeleteAMediaItemOrAllItemsSpecifiedInATextFileTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToDeleteAMediaItemOrAllItemsSpecifiedInATextFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToExportAMediaItemToAnAudioFileOrATransportFileTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToExportAMediaItemToAnAudioFileOrATransportFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToExportOneOrMoreHoursFromAStationLogToAFileTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToExportOneOrMoreHoursFromAStationLogToAFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToExportPlayLogsTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToExportPlayLogsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToGenerateAIVoiceLinksTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToGenerateAIVoiceLinksTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToImportMediaTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToImportMediaTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToLaunchAScriptOrProgramTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToLaunchAScriptOrProgramTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToMixAnHourOfLogToAMediaItemTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToMixAnHourOfLogToAMediaItemTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToMonitorOneOrMoreMediaItemsAndSendANotificationIfItHasNotBeenUpdatedRecentlyTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToMonitorOneOrMoreMediaItemsAndSendANotificationIfItHasNotBeenUpdatedRecentlyTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToPerformGeneralHousekeepingTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToPerformGeneralHousekeepingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToPerformSQLDatabaseMaintenanceTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToPerformSQLDatabaseMaintenanceTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToPublishALogHourAsAnAudioFileToMixcloudComTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToPublishALogHourAsAnAudioFileToMixcloudComTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToPublishAMediaItemToMixcloudComTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToPublishAMediaItemToMixcloudComTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToReplicateMyriadDataTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToReplicateMyriadDataTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToScheduleAdvertsTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToScheduleAdvertsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToScheduleLogTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToScheduleLogTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToSendAHTTPGetOrPostRequestTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToSendAHTTPGetOrPostRequestTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToUnscheduleAdvertsTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToUnscheduleAdvertsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToUnscheduleLogTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToUnscheduleLogTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ATaskToUpdateLogWithListenerRequestsTooltip() As String
            Get
                Return ResourceManager.GetString("ATaskToUpdateLogWithListenerRequestsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoscheduleNotPreparedText() As String
            Get
                Return ResourceManager.GetString("AutoscheduleNotPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoScheduleScheduledLogText() As String
            Get
                Return ResourceManager.GetString("AutoScheduleScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyReadTasksIfHaveEditDatabaseSettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("CanOnlyReadTasksIfHaveEditDatabaseSettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanOnlyWriteTasksIfHaveEditDatabaseSettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("CanOnlyWriteTasksIfHaveEditDatabaseSettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyScheduledLogHoursTaskNameText() As String
            Get
                Return ResourceManager.GetString("CopyScheduledLogHoursTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyStationLogHoursText() As String
            Get
                Return ResourceManager.GetString("CopyStationLogHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCopyLogHourDestAlreadyExists0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotCopyLogHourDestAlreadyExists0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDeleteHourBeforeCopy0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotDeleteHourBeforeCopy0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindStation0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotFindStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotOpenLogText() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadMediaId0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReadMediaId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingAudio0Text() As String
            Get
                Return ResourceManager.GetString("CreatingAudio0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingTaskManagerEllipsisText() As String
            Get
                Return ResourceManager.GetString("CreatingTaskManagerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentTasksText() As String
            Get
                Return ResourceManager.GetString("CurrentTasksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseMaintenanceTaskNameText() As String
            Get
                Return ResourceManager.GetString("DatabaseMaintenanceTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteASingleItemListOfMediaItemsText() As String
            Get
                Return ResourceManager.GetString("DeleteASingleItemListOfMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteMediaItemTaskNameText() As String
            Get
                Return ResourceManager.GetString("DeleteMediaItemTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadMediaPackText() As String
            Get
                Return ResourceManager.GetString("DownloadMediaPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMyriadTaskText() As String
            Get
                Return ResourceManager.GetString("EditMyriadTaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditScheduledMyriadTasksText() As String
            Get
                Return ResourceManager.GetString("EditScheduledMyriadTasksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleReplicationTasksCreatedPromptText() As String
            Get
                Return ResourceManager.GetString("ExampleReplicationTasksCreatedPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleTaskText() As String
            Get
                Return ResourceManager.GetString("ExampleTaskText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExistingMediaItemEmptySoCannotHaveItsAudioReplacedText() As String
            Get
                Return ResourceManager.GetString("ExistingMediaItemEmptySoCannotHaveItsAudioReplacedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportLogTaskCaptionText() As String
            Get
                Return ResourceManager.GetString("ExportLogTaskCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportMediaItemTaskNameText() As String
            Get
                Return ResourceManager.GetString("ExportMediaItemTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportPlayLogsTaskNameText() As String
            Get
                Return ResourceManager.GetString("ExportPlayLogsTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportScheduledLogTaskNameText() As String
            Get
                Return ResourceManager.GetString("ExportScheduledLogTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSendNotificationsStaleMediaColon0Text() As String
            Get
                Return ResourceManager.GetString("FailedToSendNotificationsStaleMediaColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToSetupDatabaseNotificationForTaskChangesText() As String
            Get
                Return ResourceManager.GetString("FailedToSetupDatabaseNotificationForTaskChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FirstDatabaseMaintenanceScheduledForText() As String
            Get
                Return ResourceManager.GetString("FirstDatabaseMaintenanceScheduledForText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateAIVoiceLinksTaskNameText() As String
            Get
                Return ResourceManager.GetString("GenerateAIVoiceLinksTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GenerateVoiceLinkText() As String
            Get
                Return ResourceManager.GetString("GenerateVoiceLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneratingAiScript0Text() As String
            Get
                Return ResourceManager.GetString("GeneratingAiScript0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetHelpAndMoreInformationAboutScheduledTasksTooltip() As String
            Get
                Return ResourceManager.GetString("GetHelpAndMoreInformationAboutScheduledTasksTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HousekeepingTaskNameText() As String
            Get
                Return ResourceManager.GetString("HousekeepingTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportingAdvertsLogsText() As String
            Get
                Return ResourceManager.GetString("ImportingAdvertsLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportMedia0Into1Text() As String
            Get
                Return ResourceManager.GetString("ImportMedia0Into1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportMediaAdvancedText() As String
            Get
                Return ResourceManager.GetString("ImportMediaAdvancedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportMediaFileText() As String
            Get
                Return ResourceManager.GetString("ImportMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportTaskFromFileTooltip() As String
            Get
                Return ResourceManager.GetString("ImportTaskFromFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ImportTransportFileText() As String
            Get
                Return ResourceManager.GetString("ImportTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallMediaPackText() As String
            Get
                Return ResourceManager.GetString("InstallMediaPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidDateRangeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("InvalidDateRangeSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidDestinationTypeText() As String
            Get
                Return ResourceManager.GetString("InvalidDestinationTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidParametersTypeTheyShouldBeOfType0Text() As String
            Get
                Return ResourceManager.GetString("InvalidParametersTypeTheyShouldBeOfType0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InvalidPublishItemTypeText() As String
            Get
                Return ResourceManager.GetString("InvalidPublishItemTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LaunchScriptOrProgramText() As String
            Get
                Return ResourceManager.GetString("LaunchScriptOrProgramText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestLockSlotIfNoRequestText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestLockSlotIfNoRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ListenerRequestLockSlotIfNoRequestToolTipText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestLockSlotIfNoRequestToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogExportCmdLineFailedErrorText() As String
            Get
                Return ResourceManager.GetString("LogExportCmdLineFailedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogHourMixdownTaskTitleText() As String
            Get
                Return ResourceManager.GetString("LogHourMixdownTaskTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Logreference0CouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("Logreference0CouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainReplicationText() As String
            Get
                Return ResourceManager.GetString("MainReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Media01HasNotBeenUpdatedText() As String
            Get
                Return ResourceManager.GetString("Media01HasNotBeenUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Media01MissingText() As String
            Get
                Return ResourceManager.GetString("Media01MissingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaId01HasNotBeenUpdatedSince2Text() As String
            Get
                Return ResourceManager.GetString("MediaId01HasNotBeenUpdatedSince2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaId0MissingDeletedText() As String
            Get
                Return ResourceManager.GetString("MediaId0MissingDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIdAlreadyInUseOverwriteNotSpecifiedText() As String
            Get
                Return ResourceManager.GetString("MediaIdAlreadyInUseOverwriteNotSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaIDsToWatchColonText() As String
            Get
                Return ResourceManager.GetString("MediaIDsToWatchColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaImporterHasNoItemsToImportText() As String
            Get
                Return ResourceManager.GetString("MediaImporterHasNoItemsToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItem0NotAnAudioFileText() As String
            Get
                Return ResourceManager.GetString("MediaItem0NotAnAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItem0NotFoundText() As String
            Get
                Return ResourceManager.GetString("MediaItem0NotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaItemsAudioWasReplacedCouldNotBeReadBackFromMediawallText() As String
            Get
                Return ResourceManager.GetString("MediaItemsAudioWasReplacedCouldNotBeReadBackFromMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaListFileImportText() As String
            Get
                Return ResourceManager.GetString("MediaListFileImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaTasksColonText() As String
            Get
                Return ResourceManager.GetString("MediaTasksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchExplanationText() As String
            Get
                Return ResourceManager.GetString("MediaWatchExplanationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchMediaEndValidityErrorText() As String
            Get
                Return ResourceManager.GetString("MediaWatchMediaEndValidityErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchMediaIdsToolTipText() As String
            Get
                Return ResourceManager.GetString("MediaWatchMediaIdsToolTipText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchMediaRangeMaxCountErrorText() As String
            Get
                Return ResourceManager.GetString("MediaWatchMediaRangeMaxCountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchMediaStartValidityErrorText() As String
            Get
                Return ResourceManager.GetString("MediaWatchMediaStartValidityErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchNoMediaIDsSpecifiedErrorText() As String
            Get
                Return ResourceManager.GetString("MediaWatchNoMediaIDsSpecifiedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchTriggerDescriptionText() As String
            Get
                Return ResourceManager.GetString("MediaWatchTriggerDescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MediaWatchWarningTimeValueValidityErrorText() As String
            Get
                Return ResourceManager.GetString("MediaWatchWarningTimeValueValidityErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixcloudAuthorisationFailedText() As String
            Get
                Return ResourceManager.GetString("MixcloudAuthorisationFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingLogEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingLogEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingLogItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingLogItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MonitorMediaItemsTaskNameText() As String
            Get
                Return ResourceManager.GetString("MonitorMediaItemsTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduledTask0ConfiguredWarningDuration1Text() As String
            Get
                Return ResourceManager.GetString("MyriadScheduledTask0ConfiguredWarningDuration1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewTaskColon01Text() As String
            Get
                Return ResourceManager.GetString("NewTaskColon01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextDatabaseMaintenanceScheduledFor0Text() As String
            Get
                Return ResourceManager.GetString("NextDatabaseMaintenanceScheduledFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAutoscheduleParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoAutoscheduleParamsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogItemsCouldBeReadForSpecifiedTimeText() As String
            Get
                Return ResourceManager.GetString("NoLogItemsCouldBeReadForSpecifiedTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogReferenceSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoLogReferenceSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogreferenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLogreferenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMasschangeParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoMasschangeParamsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaPackLocationText() As String
            Get
                Return ResourceManager.GetString("NoMediaPackLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRefreshparamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoRefreshparamsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRemoveParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoRemoveParamsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoScheduleadvertsParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoScheduleadvertsParamsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTaskSpecifiedErrorText() As String
            Get
                Return ResourceManager.GetString("NoTaskSpecifiedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotificationsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("NotificationsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTitleForMediaItemSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoTitleForMediaItemSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotLoggedInToMixcloudText() As String
            Get
                Return ResourceManager.GetString("NotLoggedInToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlacingItemText() As String
            Get
                Return ResourceManager.GetString("PlacingItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PlayLogsReportsTasksColonText() As String
            Get
                Return ResourceManager.GetString("PlayLogsReportsTasksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessMediaItemTaskNameText() As String
            Get
                Return ResourceManager.GetString("ProcessMediaItemTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessMediaItemText() As String
            Get
                Return ResourceManager.GetString("ProcessMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishAMediaItemToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishAMediaItemToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishMediaItemToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishMediaItemToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishScheduledLogHourToMixcloudText() As String
            Get
                Return ResourceManager.GetString("PublishScheduledLogHourToMixcloudText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshingLogText() As String
            Get
                Return ResourceManager.GetString("RefreshingLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshlogNotPreparedText() As String
            Get
                Return ResourceManager.GetString("RefreshlogNotPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAdvertsFromScheduledLogTaskNameText() As String
            Get
                Return ResourceManager.GetString("RemoveAdvertsFromScheduledLogTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveadvertsNotPreparedText() As String
            Get
                Return ResourceManager.GetString("RemoveadvertsNotPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplaceMediaWithFileText() As String
            Get
                Return ResourceManager.GetString("ReplaceMediaWithFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicatingText() As String
            Get
                Return ResourceManager.GetString("ReplicatingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationTaskNameText() As String
            Get
                Return ResourceManager.GetString("ReplicationTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplicationTaskSettingsColonText() As String
            Get
                Return ResourceManager.GetString("ReplicationTaskSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunAtStartupColonText() As String
            Get
                Return ResourceManager.GetString("RunAtStartupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunHousekeepingOptionalWithBracketsText() As String
            Get
                Return ResourceManager.GetString("RunHousekeepingOptionalWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunScriptOrProgramTaskNameText() As String
            Get
                Return ResourceManager.GetString("RunScriptOrProgramTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingTheTaskDueToIncorrectParametersErrorText() As String
            Get
                Return ResourceManager.GetString("SavingTheTaskDueToIncorrectParametersErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleAdvertsIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleadvertsNotPreparedText() As String
            Get
                Return ResourceManager.GetString("ScheduleadvertsNotPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduleColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogHourMixdownText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogHourMixdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScheduledLogTasksColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogTasksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingAdvertsImportingLogsAreBothDisabledInThisStationText() As String
            Get
                Return ResourceManager.GetString("SchedulingAdvertsImportingLogsAreBothDisabledInThisStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SchedulingAlreadyInProgressForStation0Text() As String
            Get
                Return ResourceManager.GetString("SchedulingAlreadyInProgressForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendAHTTPRequestTaskNameText() As String
            Get
                Return ResourceManager.GetString("SendAHTTPRequestTaskNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsReplicationText() As String
            Get
                Return ResourceManager.GetString("SettingsReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuttingDownTaskmanagerEllipsisText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownTaskmanagerEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleLogItemText() As String
            Get
                Return ResourceManager.GetString("SingleLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SQLDatabaseMaintenanceText() As String
            Get
                Return ResourceManager.GetString("SQLDatabaseMaintenanceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationCouldNotBeFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationCouldNotBeFoundInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskBusyText() As String
            Get
                Return ResourceManager.GetString("TaskBusyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskHasFinishedText() As String
            Get
                Return ResourceManager.GetString("TaskHasFinishedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskHasNoSchedulePatternErrorText() As String
            Get
                Return ResourceManager.GetString("TaskHasNoSchedulePatternErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskHasNoTitleErrorText() As String
            Get
                Return ResourceManager.GetString("TaskHasNoTitleErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskHistoryExplanationText() As String
            Get
                Return ResourceManager.GetString("TaskHistoryExplanationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskHistoryText() As String
            Get
                Return ResourceManager.GetString("TaskHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIs0Text() As String
            Get
                Return ResourceManager.GetString("TaskIs0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsCancelledText() As String
            Get
                Return ResourceManager.GetString("TaskIsCancelledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsCancellingText() As String
            Get
                Return ResourceManager.GetString("TaskIsCancellingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsFaultedText() As String
            Get
                Return ResourceManager.GetString("TaskIsFaultedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsFinishedText() As String
            Get
                Return ResourceManager.GetString("TaskIsFinishedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsRunningText() As String
            Get
                Return ResourceManager.GetString("TaskIsRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskIsStartingText() As String
            Get
                Return ResourceManager.GetString("TaskIsStartingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskmanagerTaskAdded01Text() As String
            Get
                Return ResourceManager.GetString("TaskmanagerTaskAdded01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskmanagerTaskRemoved01Text() As String
            Get
                Return ResourceManager.GetString("TaskmanagerTaskRemoved01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskNotPreparedText() As String
            Get
                Return ResourceManager.GetString("TaskNotPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskNotYetPreparedText() As String
            Get
                Return ResourceManager.GetString("TaskNotYetPreparedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskOptionsColonText() As String
            Get
                Return ResourceManager.GetString("TaskOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskParametersTabCaptionText() As String
            Get
                Return ResourceManager.GetString("TaskParametersTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskProgress0123Text() As String
            Get
                Return ResourceManager.GetString("TaskProgress0123Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskRemoved012Text() As String
            Get
                Return ResourceManager.GetString("TaskRemoved012Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TaskTypeColonText() As String
            Get
                Return ResourceManager.GetString("TaskTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheSchedulingSettingsAreNotValidText() As String
            Get
                Return ResourceManager.GetString("TheSchedulingSettingsAreNotValidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisTaskWillAlsoRunEachTimeTheManagementServiceStartsUpText() As String
            Get
                Return ResourceManager.GetString("ThisTaskWillAlsoRunEachTimeTheManagementServiceStartsUpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TimeSinceItemWasLastUpdated0Text() As String
            Get
                Return ResourceManager.GetString("TimeSinceItemWasLastUpdated0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknownArtistText() As String
            Get
                Return ResourceManager.GetString("UnknownArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknownTitleText() As String
            Get
                Return ResourceManager.GetString("UnknownTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnscheduleScheduledLogText() As String
            Get
                Return ResourceManager.GetString("UnscheduleScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnspecifiedDestinationFileText() As String
            Get
                Return ResourceManager.GetString("UnspecifiedDestinationFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedGenerationModeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedGenerationModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedTaskTypeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedTaskTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateLogWithListenerRequestsTaskTitleText() As String
            Get
                Return ResourceManager.GetString("UpdateLogWithListenerRequestsTaskTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingToMixcloudEllipsisText() As String
            Get
                Return ResourceManager.GetString("UploadingToMixcloudEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserDoesNotHavePermissionToChangeSettingsSoCannotRequestAnAppToShutdownText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToChangeSettingsSoCannotRequestAnAppToShutdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0CouldNotConvertedToMediaIdRangeStartCannotBeHigherThanEndText() As String
            Get
                Return ResourceManager.GetString("Value0CouldNotConvertedToMediaIdRangeStartCannotBeHigherThanEndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0CouldNotConvertedToMediaIdRangeText() As String
            Get
                Return ResourceManager.GetString("Value0CouldNotConvertedToMediaIdRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0CouldNotConvertedToMediaIdText() As String
            Get
                Return ResourceManager.GetString("Value0CouldNotConvertedToMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueRunningCommandlineWithParamsColon1Text() As String
            Get
                Return ResourceManager.GetString("ValueRunningCommandlineWithParamsColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueToValueText() As String
            Get
                Return ResourceManager.GetString("ValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WatchMediaText() As String
            Get
                Return ResourceManager.GetString("WatchMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlySeeOtherUsersTasksYouHaveEditDatabaseSettingsPermissionText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlySeeOtherUsersTasksYouHaveEditDatabaseSettingsPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnter1OrMoreMediaIdsText() As String
            Get
                Return ResourceManager.GetString("YouMustEnter1OrMoreMediaIdsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterATitleForThisTaskText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterATitleForThisTaskText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
