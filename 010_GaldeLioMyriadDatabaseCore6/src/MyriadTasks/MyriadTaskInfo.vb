' Holds a flat record of a task that raises change notifications: its identity, display text,
' timing, schedule and last outcome, with the task's parameters kept as a JSON string. It is
' filled either from a live MyriadTaskBase through the copying constructor or one property at a
' time, for example by JSON deserialization through the public setters. When an assigned value
' equals the stored one, setters skip the notification, except while a string or nullable field is
' still Nothing. A change also notifies the derived read-only properties whose text depends on it.
' SchedulePatternDescription is never serialized and is rebuilt whenever SchedulePattern is
' assigned.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace MyriadTasks
Public Class MyriadTaskInfo
    Implements INotifyPropertyChanged

#Region "Events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The only place the event is actually raised; NotifyPropertyChanged builds the arguments from
    ''' a property name and passes them through here.
    ''' </summary>
    Protected Sub RaisePropertyChanged(e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Overridable and Friend-visible, so subclasses and other code in the assembly can raise or
    ''' intercept notifications for any name, including derived read-only properties that have no
    ''' setter of their own.
    ''' </summary>
    Protected Friend Overridable Sub NotifyPropertyChanged(propName As String)
        RaisePropertyChanged(New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' A new instance gets a fresh unique Guid. The assignment goes through the Guid setter and so
    ''' raises PropertyChanged, although nothing can be subscribed yet.
    ''' </summary>
    Public Sub New()
        Guid = Guid.NewGuid
    End Sub

    ''' <summary>
    ''' Copies a live task's state. Given Nothing, every property keeps its default, so Guid stays
    ''' Guid.Empty, unlike with the parameterless constructor. TaskType becomes the runtime class
    ''' name, which is the key that TaskTypeDescription matches against.
    ''' </summary>
    Public Sub New(fromTask As MyriadTaskBase)
        If fromTask IsNot Nothing Then
            Me.TaskType = fromTask.GetType.Name
            Me.Guid = fromTask.TaskGuid
            Me.Title = fromTask.Title
            Me.SubTitle = fromTask.SubTitle
            ' Params is stored as JSON text by Newtonsoft, so a task whose Params is Nothing
            ' yields the string "null".
            Me.ParamsString = JsonConvert.SerializeObject(fromTask.Params)
            Me.CreatedDateTimeUtc = fromTask.CreatedDateTimeUtc
            Me.CompletedDateTimeUtc = fromTask.CompletedDateTimeUtc
            Me.StartedDateTimeUtc = fromTask.StartedDateTimeUtc
            ' Only the status is copied; Reference, StationId, LocationId, LastResult and the
            ' schedule fields are left for the caller to fill.
            Me.LastStatus = fromTask.Status
        End If
    End Sub

#End Region

#Region "Properties"

    Private _Reference As Integer
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set
            ' Value-type setters compare with Equals, so assigning the same number again raises no
            ' notification.
            If _Reference.Equals(Value) = False Then
                _Reference = Value
                NotifyPropertyChanged(NameOf(Reference))
            End If
        End Set
    End Property

    Private _Guid As Guid
    Public Property Guid As Guid
        Get
            Return _Guid
        End Get
        Set
            If _Guid.Equals(Value) = False Then
                _Guid = Value
                NotifyPropertyChanged(NameOf(Guid))
            End If
        End Set
    End Property

    Private _StationId As Integer?
    Public Property StationId As Integer?
        Get
            Return _StationId
        End Get
        Set
            ' While the stored value is Nothing the comparison is skipped, so every assignment
            ' notifies, even Nothing over Nothing. The string and other nullable setters below
            ' behave the same way.
            If _StationId Is Nothing OrElse _StationId.Equals(Value) = False Then
                _StationId = Value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Private _TaskType As String
    Public Property TaskType As String
        Get
            Return _TaskType
        End Get
        Set(ByVal value As String)
            If _TaskType Is Nothing OrElse _TaskType.Equals(value) = False Then
                _TaskType = value
                NotifyPropertyChanged(NameOf(TaskType))
                ' TaskTypeDescription is computed from TaskType, so bindings to it must be told of
                ' the change too.
                NotifyPropertyChanged(NameOf(TaskTypeDescription))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the task class name to localized display text from the resource files. A blank or
    ''' whitespace TaskType gives the unknown text.
    ''' </summary>
    Public ReadOnly Property TaskTypeDescription As String
        Get
            If String.IsNullOrWhiteSpace(TaskType) Then
                Return My.Resources.GeneralResources.UnknownText
            Else
                ' Both sides are lowered, so matching ignores case: "runprocessmyriadtask" and
                ' "RunProcessMyriadTask" both select the run-script text. A task class without its
                ' own Case here falls through to the unsupported text.
                Select Case TaskType.ToLower
                    Case "CLHousekeepingMyriadTask".ToLower
                        Return My.Resources.TaskResources.HousekeepingTaskNameText
                    Case "CLDatabaseMaintenanceMyriadTask".ToLower
                        Return My.Resources.TaskResources.DatabaseMaintenanceTaskNameText
                    Case "CLAutoScheduleMyriadTask".ToLower
                        Return My.Resources.DatabaseResources.ScheduleLogText
                    Case "CLUnScheduleMyriadTask".ToLower
                        Return My.Resources.DatabaseResources.UnScheduleLogText
                    Case "CLReplicateMyriadTask".ToLower
                        Return My.Resources.TaskResources.ReplicationTaskNameText
                    Case "ScheduleAdvertsMyriadTask".ToLower
                        Return My.Resources.SchedulingResources.ScheduleAdvertsText
                    Case "RemoveAdvertsFromLogMyriadTask".ToLower
                        Return My.Resources.TaskResources.RemoveAdvertsFromScheduledLogTaskNameText
                    Case "ImportMediaMyriadTask".ToLower
                        Return My.Resources.DatabaseResources.ImportMediaText
                    Case "LogHourMixdownMyriadTask".ToLower
                        Return My.Resources.TaskResources.LogHourMixdownTaskTitleText
                    Case "UpdateLogWithListenerRequestsMyriadTask".ToLower
                        Return My.Resources.TaskResources.UpdateLogWithListenerRequestsTaskTitleText
                    Case "PublishLogHourToMixcloudMyriadTask".ToLower
                        Return My.Resources.TaskResources.PublishScheduledLogHourToMixcloudText
                    Case "PublishItemToMixcloudMyriadTask".ToLower
                        Return My.Resources.DatabaseResources.PublishToMixcloudText
                    Case "CopyLogHourMyriadTask".ToLower
                        Return My.Resources.TaskResources.CopyScheduledLogHoursTaskNameText
                    Case "CLExportLogMyriadTask".ToLower
                        Return My.Resources.TaskResources.ExportScheduledLogTaskNameText
                    Case "RunProcessMyriadTask".ToLower
                        Return My.Resources.TaskResources.RunScriptOrProgramTaskNameText
                    Case "HttpRequestMyriadTask".ToLower
                        Return My.Resources.TaskResources.SendAHTTPRequestTaskNameText
                    Case "ExportPlayLogsMyriadTask".ToLower
                        Return My.Resources.TaskResources.ExportPlayLogsTaskNameText
                    Case "DeleteMediaItemMyriadTask".ToLower
                        Return My.Resources.TaskResources.DeleteMediaItemTaskNameText
                    Case "CLGenerateAiVoiceLinkMyriadTask".ToLower
                        Return My.Resources.TaskResources.GenerateAIVoiceLinksTaskNameText
                    Case "ExportMediaItemMyriadTask".ToLower
                        Return My.Resources.TaskResources.ExportMediaItemTaskNameText
                    Case "ProcessMediaItemMyriadTask".ToLower
                        Return My.Resources.TaskResources.ProcessMediaItemTaskNameText
                    Case "WatchMediaMyriadTask".ToLower
                        Return My.Resources.TaskResources.MonitorMediaItemsTaskNameText
                    Case Else
                        Return My.Resources.TaskResources.UnsupportedTaskTypeText
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' The field initializer makes new instances enabled, matching the DefaultValue attribute
    ''' declared on the property.
    ''' </summary>
    Private _IsEnabled As Boolean = True
    <DefaultValue(True)>
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            If _IsEnabled.Equals(value) = False Then
                _IsEnabled = value
                NotifyPropertyChanged(NameOf(IsEnabled))
            End If
        End Set
    End Property

    Private _LocationId As Integer
    Public Property LocationId As Integer
        Get
            Return _LocationId
        End Get
        Set
            If _LocationId.Equals(Value) = False Then
                _LocationId = Value
                NotifyPropertyChanged(NameOf(LocationId))
            End If
        End Set
    End Property

    Private _CreatorContactReference As Integer
    Public Property CreatorContactReference As Integer
        Get
            Return _CreatorContactReference
        End Get
        Set
            If _CreatorContactReference.Equals(Value) = False Then
                _CreatorContactReference = Value
                NotifyPropertyChanged(NameOf(CreatorContactReference))
            End If
        End Set
    End Property

    Private _Title As String
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            If _Title Is Nothing OrElse _Title.Equals(value) = False Then
                _Title = value
                NotifyPropertyChanged(NameOf(Title))
                ' Summary and ShortSummary both include Title, so they are re-announced on each
                ' Title change; SubTitle does the same.
                NotifyPropertyChanged(NameOf(Me.Summary))
                NotifyPropertyChanged(NameOf(Me.ShortSummary))
            End If
        End Set
    End Property

    Private _SubTitle As String
    Public Property SubTitle As String
        Get
            Return _SubTitle
        End Get
        Set(ByVal value As String)
            If _SubTitle Is Nothing OrElse _SubTitle.Equals(value) = False Then
                _SubTitle = value
                NotifyPropertyChanged(NameOf(SubTitle))
                NotifyPropertyChanged(NameOf(Me.Summary))
                NotifyPropertyChanged(NameOf(Me.ShortSummary))
            End If
        End Set
    End Property

    Private _CreatedDateTimeUtc As DateTime
    Public Property CreatedDateTimeUtc As DateTime
        Get
            Return _CreatedDateTimeUtc
        End Get
        Set
            If _CreatedDateTimeUtc.Equals(Value) = False Then
                _CreatedDateTimeUtc = Value
                NotifyPropertyChanged(NameOf(CreatedDateTimeUtc))
            End If
        End Set
    End Property

    Private _LastModifiedDateTimeUtc As DateTime?
    Public Property LastModifiedDateTimeUtc As DateTime?
        Get
            Return _LastModifiedDateTimeUtc
        End Get
        Set
            If _LastModifiedDateTimeUtc Is Nothing OrElse _LastModifiedDateTimeUtc.Equals(Value) = False Then
                _LastModifiedDateTimeUtc = Value
                NotifyPropertyChanged(NameOf(LastModifiedDateTimeUtc))
            End If
        End Set
    End Property

    Private _StartedDateTimeUtc As DateTime?
    Public Property StartedDateTimeUtc As DateTime?
        Get
            Return _StartedDateTimeUtc
        End Get
        Set
            If _StartedDateTimeUtc Is Nothing OrElse _StartedDateTimeUtc.Equals(Value) = False Then
                _StartedDateTimeUtc = Value
                NotifyPropertyChanged(NameOf(StartedDateTimeUtc))
            End If
        End Set
    End Property

    Private _CompletedDateTimeUtc As DateTime?
    Public Property CompletedDateTimeUtc As DateTime?
        Get
            Return _CompletedDateTimeUtc
        End Get
        Set
            If _CompletedDateTimeUtc Is Nothing OrElse _CompletedDateTimeUtc.Equals(Value) = False Then
                _CompletedDateTimeUtc = Value
                NotifyPropertyChanged(NameOf(CompletedDateTimeUtc))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Elapsed run time, derived from LastStatus rather than stored. Running measures from
    ''' StartedDateTimeUtc to now, Finished uses the completion time, and any other status gives
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property RunDuration As TimeSpan?
        Get
            Select Case LastStatus
                Case MyriadTaskBase.TaskStatusEnum.Running
                    ' This is nullable arithmetic, so a Nothing StartedDateTimeUtc gives Nothing.
                    ' Example: started 10:00:00 UTC with now at 10:05:30 UTC gives 00:05:30.
                    Return DateTime.UtcNow - StartedDateTimeUtc
                Case MyriadTaskBase.TaskStatusEnum.Finished
                    ' Example: started 09:00:00 and completed 09:02:15 gives 00:02:15.
                    Return CompletedDateTimeUtc.Value - StartedDateTimeUtc
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Private _ParamsString As String
    Public Property ParamsString As String
        Get
            Return _ParamsString
        End Get
        Set(ByVal value As String)
            If _ParamsString Is Nothing OrElse _ParamsString.Equals(value) = False Then
                _ParamsString = value
                NotifyPropertyChanged(NameOf(ParamsString))
            End If
        End Set
    End Property

    Private _RunAtStartup As Boolean
    Public Property RunAtStartup As Boolean
        Get
            Return _RunAtStartup
        End Get
        Set
            If _RunAtStartup.Equals(Value) = False Then
                _RunAtStartup = Value
                NotifyPropertyChanged(NameOf(RunAtStartup))
            End If
        End Set
    End Property

    Private _SchedulePattern As String
    Public Property SchedulePattern As String
        Get
            Return _SchedulePattern
        End Get
        Set(ByVal value As String)
            If _SchedulePattern Is Nothing OrElse _SchedulePattern.Equals(value) = False Then
                _SchedulePattern = value
                ' VB string comparison treats Nothing as "", so both Nothing and "" take the Else
                ' branch and clear the description.
                If _SchedulePattern > "" Then
                    Try
                        ' Converts the cron pattern into readable text with 24-hour times, and the
                        ' setter passes it on to Summary. It is assigned before SchedulePattern
                        ' itself is announced, so listeners that read both see matching values.
                        Me.SchedulePatternDescription = CronExpressionDescriptor.ExpressionDescriptor.GetDescription(_SchedulePattern, New CronExpressionDescriptor.Options With {.Use24HourTimeFormat = True})
                    Catch ex As Exception
                        ' Any parse failure is caught here, so an unparseable pattern is still
                        ' stored and only its description shows the invalid marker.
                        Me.SchedulePatternDescription = My.Resources.GeneralResources.InvalidWithBracketsText
                    End Try
                Else
                    Me.SchedulePatternDescription = ""
                End If
                NotifyPropertyChanged(NameOf(SchedulePattern))
            End If
        End Set
    End Property

    Private _SchedulePatternDescription As String
    ''' <summary>
    ''' Excluded from JSON and privately set, so its only source is the SchedulePattern setter.
    ''' Deserializing a pattern therefore rebuilds it.
    ''' </summary>
    <JsonIgnore>
    Public Property SchedulePatternDescription As String
        Get
            Return _SchedulePatternDescription
        End Get
        Private Set(ByVal value As String)
            If _SchedulePatternDescription Is Nothing OrElse _SchedulePatternDescription.Equals(value) = False Then
                _SchedulePatternDescription = value
                NotifyPropertyChanged(NameOf(Me.SchedulePatternDescription))
                NotifyPropertyChanged(NameOf(Me.Summary))
                NotifyPropertyChanged(NameOf(Me.ShortSummary))
            End If
        End Set
    End Property

    Private _LastStatus As MyriadTaskBase.TaskStatusEnum
    ''' <summary>
    ''' Serialized as the enum member name instead of its number, so stored JSON still maps to the
    ''' same member if numeric values shift.
    ''' </summary>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Property LastStatus As MyriadTaskBase.TaskStatusEnum
        Get
            Return _LastStatus
        End Get
        Set
            If _LastStatus.Equals(Value) = False Then
                _LastStatus = Value
                NotifyPropertyChanged(NameOf(LastStatus))
                NotifyPropertyChanged(NameOf(LastStatusWithResult))
                NotifyPropertyChanged(NameOf(Me.Summary))
            End If
        End Set
    End Property

    Public ReadOnly Property LastStatusWithResult As String
        Get
            If LastStatus = MyriadTaskBase.TaskStatusEnum.Faulted Then
                ' Only a Faulted status appends LastResult, and only when it has non-whitespace
                ' text. Example: Faulted with LastResult "File not found" gives the Faulted
                ' description followed by " - File not found". Any other status shows the
                ' description alone.
                Return EnumFunctions.EnumDescription(Me.LastStatus) & If(String.IsNullOrWhiteSpace(LastResult) = False, " - " & LastResult, "")
            Else
                Return EnumFunctions.EnumDescription(Me.LastStatus)
            End If
        End Get
    End Property

    Private _LastResult As String
    Public Property LastResult As String
        Get
            Return _LastResult
        End Get
        Set(ByVal value As String)
            If _LastResult Is Nothing OrElse _LastResult.Equals(value) = False Then
                _LastResult = value
                NotifyPropertyChanged(NameOf(LastResult))
                ' LastStatusWithResult embeds LastResult, so its binding is refreshed as well.
                NotifyPropertyChanged(NameOf(LastStatusWithResult))
            End If
        End Set
    End Property

    Private _LastRunId As Integer?
    Public Property LastRunId As Integer?
        Get
            Return _LastRunId
        End Get
        Set
            If _LastRunId Is Nothing OrElse _LastRunId.Equals(Value) = False Then
                _LastRunId = Value
                NotifyPropertyChanged(NameOf(LastRunId))
            End If
        End Set
    End Property

    Public ReadOnly Property ShortSummary As String
        Get
            ' Gives Title, then " - SubTitle" when SubTitle is non-empty; a Nothing Title
            ' interpolates as an empty string.
            Dim result As String = $"{Me.Title}"
            If Me.SubTitle > "" Then result &= $" - {Me.SubTitle}"
            Return result
        End Get
    End Property

    Public ReadOnly Property Summary As String
        Get
            ' Extends ShortSummary's form with the Reference number and the schedule description.
            ' Example: Reference 12, Title "Backup", SubTitle "Nightly" and description "At 02:00"
            ' give "12:Backup - Nightly (At 02:00)". With no subtitle and no schedule it is just
            ' "12:Backup".
            Dim result As String = $"{Me.Reference}:{Me.Title}"
            If Me.SubTitle > "" Then result &= $" - {Me.SubTitle}"
            If Me.SchedulePatternDescription > "" Then result &= $" ({Me.SchedulePatternDescription})"
            Return result
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns Summary, so lists and debug views show the same text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Summary
    End Function

#End Region

End Class
End Namespace
