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
    Public Class SchedulingResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.SchedulingResources", GetType(SchedulingResources).Assembly)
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
        
        Public Shared ReadOnly Property AdvertLogFilesText() As String
            Get
                Return ResourceManager.GetString("AdvertLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertLogsText() As String
            Get
                Return ResourceManager.GetString("AdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertsMergedColonText() As String
            Get
                Return ResourceManager.GetString("AdvertsMergedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertsMergedText() As String
            Get
                Return ResourceManager.GetString("AdvertsMergedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyScheduledEitherYesterdayTomorrowWithinColonText() As String
            Get
                Return ResourceManager.GetString("AlreadyScheduledEitherYesterdayTomorrowWithinColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyScheduledToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("AlreadyScheduledToPlayWithinColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToGenerateAdvertLogsForStartToEndThenRegenerateNewAdvertLogsForRangeAboveReMergeQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToGenerateAdvertLogsForStartToEndThenRegenerateNewAdvertLogsForRangeAb"& _
                        "oveReMergeQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToReImportAdvertLogsForHoursDaysSpecifiedThisWillRemoveAnyExistingUnPlayedBreaksQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToReImportAdvertLogsForHoursDaysSpecifiedThisWillRemoveAnyExistingUnPl"& _
                        "ayedBreaksQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallyRunScheduleWarningsReportMissingItemsUnderrunningHoursAfterSchedulingImportingAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyRunScheduleWarningsReportMissingItemsUnderrunningHoursAfterSchedulingImport"& _
                        "ingAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutomaticallySchedulingImportingAdvertLogsColonText() As String
            Get
                Return ResourceManager.GetString("AutomaticallySchedulingImportingAdvertLogsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoSchedule0Text() As String
            Get
                Return ResourceManager.GetString("AutoSchedule0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoScheduleStartingInValueText() As String
            Get
                Return ResourceManager.GetString("AutoScheduleStartingInValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoscheduleStatusColonText() As String
            Get
                Return ResourceManager.GetString("AutoscheduleStatusColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoSchedulingEllipsisText() As String
            Get
                Return ResourceManager.GetString("AutoSchedulingEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotCopySameHourOnTopItself0Text() As String
            Get
                Return ResourceManager.GetString("CannotCopySameHourOnTopItself0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CompletedSchedulingAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("CompletedSchedulingAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotReadAdvertLogsFromDropboxValueErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadAdvertLogsFromDropboxValueErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("CreatingAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingRenamingExistingAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("DeletingRenamingExistingAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnableImportingPartialOrFullScheduledHoursFromSimulcastLogFilesText() As String
            Get
                Return ResourceManager.GetString("EnableImportingPartialOrFullScheduledHoursFromSimulcastLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErasingOldAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("ErasingOldAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GeneratingAdvertLogsErrorText() As String
            Get
                Return ResourceManager.GetString("GeneratingAdvertLogsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Hour0CouldNotBeFoundInLogDoYouWantToContinueMergingAdvertLogsQuestionText() As String
            Get
                Return ResourceManager.GetString("Hour0CouldNotBeFoundInLogDoYouWantToContinueMergingAdvertLogsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HourAlreadyExistInDestinationStation0Text() As String
            Get
                Return ResourceManager.GetString("HourAlreadyExistInDestinationStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingAdvertLogsText() As String
            Get
                Return ResourceManager.GetString("ImportingAdvertLogsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidParameterDestloghourNotValidLogHour0Text() As String
            Get
                Return ResourceManager.GetString("InvalidParameterDestloghourNotValidLogHour0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidParameterDeststationidNotValidStation0Text() As String
            Get
                Return ResourceManager.GetString("InvalidParameterDeststationidNotValidStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidParameterSourceloghourNotValidLogHour0Text() As String
            Get
                Return ResourceManager.GetString("InvalidParameterSourceloghourNotValidLogHour0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogAutoFilledNotificationText() As String
            Get
                Return ResourceManager.GetString("LogAutoFilledNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogCopyHourCommandInvalidStationErrorText() As String
            Get
                Return ResourceManager.GetString("LogCopyHourCommandInvalidStationErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LogCopyHourCommandNoParametersErrorText() As String
            Get
                Return ResourceManager.GetString("LogCopyHourCommandNoParametersErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("MergeAdvertBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MergeTheAdvertBreaksFromAdvertLogFilesText() As String
            Get
                Return ResourceManager.GetString("MergeTheAdvertBreaksFromAdvertLogFilesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutAutofillHasAddedItemsToHourFor0Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutAutofillHasAddedItemsToHourFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasAutomaticallyRemovedOldLogHoursFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasAutomaticallyRemovedOldLogHoursFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasAutomaticallyRemovedOldLogHoursToBeReplacedFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasAutomaticallyRemovedOldLogHoursToBeReplacedFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasAutomaticallyScheduledFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasAutomaticallyScheduledFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasAutomaticallyScheduledImportedAdvertsFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasAutomaticallyScheduledImportedAdvertsFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasEmergencyScheduledAdvertsFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasEmergencyScheduledAdvertsFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutHasEmergencyScheduledFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutHasEmergencyScheduledFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoUnscheduleParamsObjectText() As String
            Get
                Return ResourceManager.GetString("NoUnscheduleParamsObjectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PreSchedule0Text() As String
            Get
                Return ResourceManager.GetString("PreSchedule0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PressSToDoTestScheduleUToDoTestUnscheduleDToCheckDtuUsageOrXToExitText() As String
            Get
                Return ResourceManager.GetString("PressSToDoTestScheduleUToDoTestUnscheduleDToCheckDtuUsageOrXToExitText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReceivedInvalidAutoschedulerequestText() As String
            Get
                Return ResourceManager.GetString("ReceivedInvalidAutoschedulerequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReceivedInvalidUnschedulerequestText() As String
            Get
                Return ResourceManager.GetString("ReceivedInvalidUnschedulerequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAdvertsFromLogToolTipText() As String
            Get
                Return ResourceManager.GetString("RemoveAdvertsFromLogToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAdvertsFromUnplayedBreaksText() As String
            Get
                Return ResourceManager.GetString("RemoveAdvertsFromUnplayedBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAdvertsText() As String
            Get
                Return ResourceManager.GetString("RemoveAdvertsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAllAdvertsFromTheAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("RemoveAllAdvertsFromTheAdvertBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveAnyAdvertsFromAnyImportedBreaksReturningBreaksToNonScheduledBreaksText() As String
            Get
                Return ResourceManager.GetString("RemoveAnyAdvertsFromAnyImportedBreaksReturningBreaksToNonScheduledBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemovingAdvertLogsErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertLogsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAdvertsIntoAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsIntoAdvertBreaksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAdvertsText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAdvertsToolTipText() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvertsToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAndReMergeExistingHoursText() As String
            Get
                Return ResourceManager.GetString("ScheduleAndReMergeExistingHoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAutoAddHoursText() As String
            Get
                Return ResourceManager.GetString("ScheduleAutoAddHoursText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAutoRemovedOldEntriesNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleAutoRemovedOldEntriesNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAutoScheduledAdvertsNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleAutoScheduledAdvertsNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleAutoScheduledNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleAutoScheduledNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduledDayText() As String
            Get
                Return ResourceManager.GetString("ScheduledDayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduledText() As String
            Get
                Return ResourceManager.GetString("ScheduledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleEmergencyScheduledAdvertsNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleEmergencyScheduledAdvertsNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleEmergencyScheduledNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleEmergencyScheduledNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleLogEditingAdvertDeletedNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleLogEditingAdvertDeletedNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleOverwritingHoursNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleOverwritingHoursNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleUserRemovedHoursAdvertsNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleUserRemovedHoursAdvertsNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleUserRemovedHoursNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleUserRemovedHoursNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleUserScheduledAdvertsNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleUserScheduledAdvertsNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleUserScheduleNotificationText() As String
            Get
                Return ResourceManager.GetString("ScheduleUserScheduleNotificationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Scheduling0Text() As String
            Get
                Return ResourceManager.GetString("Scheduling0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingAnalysisText() As String
            Get
                Return ResourceManager.GetString("SchedulingAnalysisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingHistoryText() As String
            Get
                Return ResourceManager.GetString("SchedulingHistoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingOverridesInQuotesText() As String
            Get
                Return ResourceManager.GetString("SchedulingOverridesInQuotesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingReportsColonText() As String
            Get
                Return ResourceManager.GetString("SchedulingReportsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingTasksAlreadyRunningPostponingText() As String
            Get
                Return ResourceManager.GetString("SchedulingTasksAlreadyRunningPostponingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingText() As String
            Get
                Return ResourceManager.GetString("SchedulingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendingTestScheduleMessageText() As String
            Get
                Return ResourceManager.GetString("SendingTestScheduleMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SendingTestUnscheduleMessageText() As String
            Get
                Return ResourceManager.GetString("SendingTestUnscheduleMessageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SourceHourEmptyFor0Text() As String
            Get
                Return ResourceManager.GetString("SourceHourEmptyFor0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnSchedule0Text() As String
            Get
                Return ResourceManager.GetString("UnSchedule0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnScheduleText() As String
            Get
                Return ResourceManager.GetString("UnScheduleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnschedulingAlreadyInProgressForStation0Text() As String
            Get
                Return ResourceManager.GetString("UnschedulingAlreadyInProgressForStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnschedulingItemsFromScheduledLogErrorText() As String
            Get
                Return ResourceManager.GetString("UnschedulingItemsFromScheduledLogErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueHasRemovedScheduledAdvertsFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("ValueHasRemovedScheduledAdvertsFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueHasScheduledAdvertsFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("ValueHasScheduledAdvertsFrom0To1For2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueHasScheduledFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("ValueHasScheduledFrom0To1For2Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
