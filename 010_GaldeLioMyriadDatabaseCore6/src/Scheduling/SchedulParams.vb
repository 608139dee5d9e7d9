' Parameter objects for refreshing or unscheduling logs over a UTC hour range, plus a result type
' reporting whether unscheduling succeeded. Runtime-only members such as the sender, callback,
' progress and wait cursor are marked JsonIgnore, so only dates, categories and flags survive JSON
' serialization. After deserializing, those ignored members are Nothing and must be assigned again
' before use.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Database
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace Scheduling

 Public Class LogRefreshParams
     Inherits ScheduleLogsParamsWithDatesBase

     <JsonIgnore> Public Sender As Object
     ''' <summary>Should be a valid AppCallbackLocal for the application or AppCallbackRemote for Hydra</summary>
     <JsonIgnore> Public AppCallback As IAppCallback

     <JsonIgnore> Public Progress As Common6.ProgressItem
     <JsonIgnore> Public WaitCursor As Common6.WaitCursor

     Public Property SongCategories As List(Of Integer)
     Public Property LinkCategories As List(Of Integer)
     Public Property NewsCategories As List(Of Integer)
     Public Property AdvertCategories As List(Of Integer)

     ''' <summary>
     ''' Leaves every category list Nothing and sets no hour range.
     ''' </summary>
     Public Sub New()

     End Sub

     Public Sub New(sender As Object, firstHourUtc As Date, lastHourUtc As Date, reason As ScheduleReasonEnum,
                    waitCursor As WaitCursor)
         MyBase.New(reason)

         Me.Sender = sender
         ' FirstHourUtc and LastHourUtc are not declared here, so they come from
         ' ScheduleLogsParamsWithDatesBase.
         Me.FirstHourUtc = firstHourUtc
         Me.LastHourUtc = lastHourUtc
         Me.WaitCursor = waitCursor
     End Sub

 End Class

 Public Class UnScheduleParams
     Inherits ScheduleLogsParamsBase

     <JsonIgnore> Public Sender As Object
     ''' <summary>
     ''' UnScheduleParams derives from the dateless base, so it declares its own hour range.
     ''' </summary>
     Public Property FirstHourUtc As Date
     Public Property LastHourUtc As Date

     ''' <summary>Should be a valid AppCallbackLocal for the application or AppCallbackRemote for Hydra</summary>
     <JsonIgnore> Public AppCallback As IAppCallback
     Public Property SilentMode As Boolean

     <JsonIgnore> Public Progress As Common6.ProgressClass
     <JsonIgnore> Public WaitCursor As Common6.WaitCursor

     Public Property RemoveAllItems As Boolean
     Public Property SongCategoriesToUnSchedule As List(Of Integer)
     Public Property LinkCategoriesToUnSchedule As List(Of Integer)
     Public Property RemoveAdverts As Boolean

     Public Sub New()
         ' Without a caller-supplied reason, the schedule reason defaults to ScheduleQuery.
         MyBase.New(ScheduleReasonEnum.ScheduleQuery)

     End Sub

     Public Sub New(sender As Object, firstHourUtc As Date, lastHourUtc As Date, reason As ScheduleReasonEnum,
               waitCursor As WaitCursor)
         MyBase.New(reason)

         Me.Sender = sender
         Me.FirstHourUtc = firstHourUtc
         Me.LastHourUtc = lastHourUtc
         Me.WaitCursor = waitCursor
     End Sub

 End Class

 Public Structure UnScheduleResult
     Public Property UnSchedulingResult As Boolean
     Public Property FailureReason As String

     Public Sub New(newResult As Boolean)
         ' Me.New() zero-initialises the structure first, so FailureReason stays Nothing unless
         ' passed in.
         Me.New()

         Me.UnSchedulingResult = newResult
     End Sub

     Public Sub New(newResult As Boolean, failureReason As String)
         Me.New()

         Me.UnSchedulingResult = newResult
         Me.FailureReason = failureReason
     End Sub

     Public Overrides Function ToString() As String
         ' Success ignores FailureReason entirely; a failure whose reason is "locked" gives the
         ' formatted reason text, while a failure with Nothing or an empty reason gives the
         ' generic failed text, since VB compares Nothing as an empty string.
         If UnSchedulingResult Then
             Return GeneralResources.OkText
         ElseIf FailureReason > "" Then
             Return String.Format(My.Resources.DatabaseResources.ResultFailedReasonColon0Text, FailureReason)
         Else
             Return My.Resources.DatabaseResources.ResultColonFailedText
         End If
     End Function


 End Structure

End Namespace
