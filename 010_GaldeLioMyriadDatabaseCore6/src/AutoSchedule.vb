' Schedules a range of whole UTC hours into one station's shared playout log and then optionally
' merges adverts and sends the log to station exports. The constructor binds a database and
' station id and fetches the shared playout log once. AutoScheduleAsync checks that log, snaps the
' requested bounds to whole hours and hands them to ScheduleHoursIntoLogEnhancedAsync.
' AutoScheduleLogAsync adds the merge and export steps after a successful schedule.
' AutoScheduleParams carries the run options, and its JSON attributes decide which options are
' persisted and how absent ones are filled. A private helper attaches future moves to category
' items and their media packet items.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json

Partial Public Class AutoSchedule

#Region " General Private Variables "
    ''' <summary>
    ''' Keyed by item type, with each list holding the schedulable media packets for that type.
    ''' </summary>
    Private _MediaPackets As Dictionary(Of MyriadItemTypes, List(Of Scheduler.SchedulableMediaPacket))

    Private ReadOnly _ObjectWatcher As New ObjectWatcher(Me)

    ''' <summary>
    ''' Is not Nothing for a specific template.
    ''' </summary>
    Public ReadOnly MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Used to fetch the shared playout log and reported in the message when that log has no
    ''' station.
    ''' </summary>
    Public ReadOnly StationId As Integer

    ''' <summary>
    ''' Assigned only in the constructor and may be Nothing, which AutoScheduleAsync and
    ''' LoadScheduleLogSettingsPreset check for before use.
    ''' </summary>
    Public ReadOnly PlayoutLog As MyriadLog

    Private ReadOnly _ClockAssignmentSetCache As New Dictionary(Of Integer, ClockAssignmentSetInfo)

    ''' <summary>
    ''' A public field, so a caller can replace the delegate the constructor stored.
    ''' </summary>
    Public PromptForClockSettingsAsyncDelegate As PromptForClockSettingsAsync

    ''' <summary> True when the shifts belong to the given item type and category. </summary>
    Private Shared Function AreEqual(shifts As Media.CategoryDeckShifts, itemType As MyriadItemTypes, categoryNumber As Integer) As Boolean
        ' Item types are compared by their numeric values, so the enum on the shifts object only
        ' has to share numbering with MyriadItemTypes. Nothing shifts never match.
        Return shifts IsNot Nothing AndAlso CInt(shifts.ItemType) = CInt(itemType) AndAlso shifts.CategoryNumber = categoryNumber
    End Function

    ''' <summary> Schedule Log Futures against the given category items. 
    ''' </summary>
    ''' <remarks>Rely on the play count of the given media item and match to the posiition in the given
    ''' sequence of hours.</remarks>
    Private Sub AssignPlayCountBasedFutureMovesToDeckItems(allPendingFutureMoves As List(Of FutureMoves.MediaItemFutureMove),
                                                           itemsInCat As List(Of Scheduler.CategoryItem))
        ' Returns without change when either list has no items.
        If Not allPendingFutureMoves.HasItems OrElse Not itemsInCat.HasItems Then Return
        ' Moves without MovePlays are skipped entirely and are linked nowhere.
        For Each moveItem In allPendingFutureMoves.Where(Function(m) m.MovePlays IsNot Nothing)
            ' Only the first item matching the MediaId gets the move directly (the deck holds one
            ' item type and MediaIds are unique). Later duplicates in the list get nothing here.
            Dim catItem = itemsInCat.FirstOrDefault(Function(item) item.MediaInfo.MediaId = moveItem.MediaId)
            ' A move whose MediaId matches no category item can still be linked to packet items in
            ' the loop below.
            If catItem IsNot Nothing Then
                ' The list is created lazily, so LinkedFutureMoves stays Nothing on items that
                ' never get a move.
                If catItem.MediaInfo.LinkedFutureMoves Is Nothing Then catItem.MediaInfo.LinkedFutureMoves = New List(Of FutureMoves.MediaItemFutureMove)
                catItem.MediaInfo.LinkedFutureMoves.Add(moveItem)
            End If
            ' Each packet links the move only on its first item with the same MediaId. The same
            ' move instance can be added to a category item and to several packets. For example, a
            ' move for MediaId 7 with category item A (MediaId 7) and item B whose packet holds 7
            ' ends up in both A.MediaInfo and B's packet item.
            For Each item In itemsInCat.Where(Function(ci) ci.MediaPacket IsNot Nothing).ToList
                Dim mp = item.MediaPacket.Items.FirstOrDefault(Function(mpi) mpi.MediaId = moveItem.MediaId)
                If mp IsNot Nothing Then
                    If mp.LinkedFutureMoves Is Nothing Then mp.LinkedFutureMoves = New List(Of FutureMoves.MediaItemFutureMove)
                    mp.LinkedFutureMoves.Add(moveItem)
                End If
            Next
        Next
    End Sub

#End Region

#Region " Public Properties and Methods "

    ''' <summary>
    ''' Each constructor passes its argument straight to the matching ResultBase constructor.
    ''' </summary>
    Public Class PreScheduleCheckResult
        Inherits ResultBase
        Public Sub New()
        End Sub
        Public Sub New(fromResult As ResultBase)
            MyBase.New(fromResult)
        End Sub
        Public Sub New(failMessage As String)
            MyBase.New(failMessage, Nothing)
        End Sub
        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        ''' <summary> the dates and hours where there is no clock template assigned or there is a conflict. </summary>
        Public Property AskForClockForHours As New List(Of Date)
        Public Property AskForClockYear As New List(Of Date)
    End Class


    ''' <summary>
    ''' Identifies a simulcast log file by its day, its file name and two flags of its location.
    ''' </summary>
    Private Class SimulcastFileToRead
        Public ReadOnly BaseDate As Date
        Public LogFileName As String
        Public ReadOnly LogFilesLocation As LogFilesLocation

        Public Sub New()
        End Sub
        Public Sub New(loc As LogFilesLocation, baseDate As Date, fileName As String)
            ' With no location, every field keeps its default: BaseDate is Date.MinValue and both
            ' LogFileName and LogFilesLocation are Nothing.
            If loc Is Nothing Then Exit Sub
            LogFilesLocation = loc
            ' The time of day is dropped so that later comparisons go by calendar day only.
            Me.BaseDate = baseDate.Date
            LogFileName = fileName
        End Sub
        ''' <summary>
        ''' Matches when the days are equal, the file names are equal ignoring case, and both
        ''' location flags agree. Other location properties are not compared, so 10:30 and 23:00 on
        ''' the same day with the same name and flags count as the same file.
        ''' </summary>
        Public Overloads Function IsSame(loc As LogFilesLocation, baseDate As Date,
                                         fileName As String) As Boolean
            If loc Is Nothing Then Return False
            Return Date.Compare(Me.BaseDate, baseDate.Date) = 0 AndAlso
                   String.Equals(LogFileName, fileName, StringComparison.InvariantCultureIgnoreCase) AndAlso
                   LogFilesLocation.UseUTCForFilenames = loc.UseUTCForFilenames AndAlso
                   LogFilesLocation.MediaFieldIsExternalReference = loc.MediaFieldIsExternalReference
        End Function
    End Class

    ''' <summary>
    ''' Fields marked JsonIgnore hold runtime objects that are never persisted. With
    ''' IgnoreAndPopulate, a property equal to its default is left out when written, and a property
    ''' absent from the JSON is set to that default when read.
    ''' </summary>
    Public Class AutoScheduleParams
        Inherits ScheduleLogsParamsBase

        Public Sub New()
            ' The reason is Unspecified, and Json.NET uses this parameterless constructor when
            ' deserializing.
            MyBase.New(ScheduleReasonEnum.Unspecified)
        End Sub
        ''' <summary>
        ''' The hour bounds are stored unchanged, and AutoScheduleAsync snaps them to whole hours
        ''' later.
        ''' </summary>
        Public Sub New(sender As Object, firstHourUtc As Date, lastHourUtc As Date,
                       reason As ScheduleReasonEnum, qaeState As QaeState, waitCursor As WaitCursor)
            MyBase.New(reason)
            Me.Sender = sender
            Me.FirstHourUtc = firstHourUtc
            Me.LastHourUtc = lastHourUtc
            Me.QAEState = qaeState
            Me.WaitCursor = waitCursor
        End Sub

        <JsonIgnore> Public Sender As Object
        <JsonIgnore> Public QAEState As QaeState

        ''' <summary> The hour to begin scheduling in UTC. </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property FirstHourUtc As Date
        ''' <summary> The hour to end scheduling in UTC. </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LastHourUtc As Date
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property EmergencySchedule As Boolean
        <JsonIgnore> Public AppCallback As IAppCallback

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property AutoPurge As Boolean = True

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(False)> Public Property SilentMode As Boolean

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property ScheduleMainLog As Boolean = True

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property TryCopyFromParent As Boolean = True
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property TryLogImport As Boolean = True
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property TryMyriadSchedule As Boolean = True
        ''' <summary> Bypass clearing the hour contents if the hour duration reaches this cap.. </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ExistingHourContentsDuration As TimeSpan = TimeSpan.Zero

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        <DefaultValue(True)> Public Property TryAdvertMerge As Boolean = True

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceAdvertMerge As Boolean = False

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property AskForClockForHoursAnswers As Dictionary(Of Date, Integer)

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property AskForClockYearAnswers As Dictionary(Of Date, Integer)

        ''' <summary>
        ''' Having no DefaultValue attribute, its Json.NET default is False. It is written only when
        ''' True, and a JSON object that omits it yields False rather than the initializer's True.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property SendToStationExports As Boolean = True

        ''' <summary>
        ''' Progress is passed to MergeAdvertLogAsync for reporting advert log progress.
        ''' </summary>
        <JsonIgnore> Public Progress As ProgressClass
        <JsonIgnore> Public WaitCursor As WaitCursor
        Private m_CurrentUser As MyriadUser
        <JsonIgnore>
        Public Property CurrentUser() As MyriadUser
            Get
                Return m_CurrentUser
            End Get
            Set(value As MyriadUser)
                m_CurrentUser = value
            End Set
        End Property
        <JsonIgnore> Public CreateScheduleTemplateProgress As ProgressItem

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property SongCategoryScheduleOrder As List(Of ScheduleLogParams.CategoryDisplayTask)
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LinkCategoryScheduleOrder As List(Of ScheduleLogParams.CategoryDisplayTask)
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property BypassSongScheduling As Boolean
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property BypassLinkScheduling As Boolean

        ''' <summary>
        ''' Becomes SingleProgress of the merge parameters, while StationExportsProgress becomes
        ''' ReadLogProgress of the export parameters.
        ''' </summary>
        <JsonIgnore> Public MergeAdvertsProgress As ProgressItem
        <JsonIgnore> Public StationExportsProgress As ProgressItem

        ''' <summary>
        ''' Passed to the exporter as its Stations list.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property SendToStationExportsOrder As List(Of ScheduleLogParams.StationExportsDisplayTask)
    End Class

    ''' <summary>
    ''' A structure, so callers get copies, and AutoScheduleLogAsync edits only its local copy.
    ''' </summary>
    Public Structure AutoScheduleResult
        ''' <summary> True if the scheduling template was prepared OK. </summary>
        Public Property SchedulingResult As Boolean
        ''' <summary> The reason for the fail. </summary>
        Public Property FailureReason As String

        ''' <summary>
        ''' FailureReason stays Nothing.
        ''' </summary>
        Public Sub New(newResult As Boolean)
            SchedulingResult = newResult
        End Sub

        Public Sub New(newResult As Boolean, failureReason As String)
            SchedulingResult = newResult
            Me.FailureReason = failureReason
        End Sub

        Public Overrides Function ToString() As String
            ' A success shows the OK text even when FailureReason was set by a failed merge or
            ' export.
            If SchedulingResult Then
                Return Localisation.My.Resources.GeneralResources.OkText
            ElseIf FailureReason > "" Then
                Return String.Format(My.Resources.DatabaseResources.ResultFailedReasonColon0Text, FailureReason)
            Else
                Return My.Resources.DatabaseResources.ResultColonFailedText
            End If
        End Function
    End Structure

    ''' <summary>
    ''' Keeps instances from being created without a database and station.
    ''' </summary>
    Private Sub New()
    End Sub
    Sub New(database As MyriadDatabase, stationId As Integer, promptForClockCallbackDelegate As PromptForClockSettingsAsync)
        Me.MyriadDatabase = database
        Me.StationId = stationId
        Me.PromptForClockSettingsAsyncDelegate = promptForClockCallbackDelegate
        PlayoutLog = Me.MyriadDatabase.GetSharedPlayoutLog(Me.StationId, True)
    End Sub

    ''' <summary>
    ''' Schedules the hours from params.FirstHourUtc to params.LastHourUtc (whole hours) into the
    ''' station's shared playout log.
    ''' </summary>
    Public Async Function AutoScheduleAsync(params As AutoScheduleParams, ct As CancellationToken) As Task(Of AutoScheduleResult)
        ' Missing parameters or a missing station give a failed result instead of an exception.
        If params Is Nothing Then Return New AutoScheduleResult(False, My.Resources.DatabaseResources.NoParametersSuppliedText)
        Dim thisStation As StationInfo = PlayoutLog?.StationInfo
        If thisStation Is Nothing Then Return New AutoScheduleResult(False, String.Format(My.Resources.DatabaseResources.Station0CouldNotBeFoundInDatabaseText, StationId))
        ' Both bounds are truncated to the start of their hour, so 14:37:20 becomes 14:00 on the
        ' same day.
        Dim startHourUtc As Date = params.FirstHourUtc.Date.AddHours(params.FirstHourUtc.Hour)
        Dim endHourUtc As Date = params.LastHourUtc.Date.AddHours(params.LastHourUtc.Hour)
        ' Scheduling uses the truncated bounds and the log whose station was checked above.
        Return Await ScheduleHoursIntoLogEnhancedAsync(params, thisStation, startHourUtc, endHourUtc, PlayoutLog, ct)
    End Function

    ''' <summary>
    ''' The whole schedule run: schedules the hours (AutoScheduleAsync), then merges the advert logs
    ''' into them when ForceAdvertMerge is set, or TryAdvertMerge is and the station schedules or
    ''' imports adverts, then sends the log to the station exports in SendToStationExportsOrder when
    ''' SendToStationExports is set. A failed step ends the run; once the hours are scheduled the
    ''' result stays a success and a failed merge or export gives its FailureReason.
    ''' </summary>
    Public Async Function AutoScheduleLogAsync(params As AutoScheduleParams, ct As CancellationToken) As Task(Of AutoScheduleResult)
        Dim result = Await AutoScheduleAsync(params, ct)
        ' A failed schedule skips the merge and export steps.
        If Not result.SchedulingResult Then Return result
        ' PlayoutLog cannot be Nothing here, because a successful schedule required
        ' PlayoutLog?.StationInfo to be found.
        If params.ForceAdvertMerge OrElse (params.TryAdvertMerge AndAlso PlayoutLog.StationSettings.IsAdvertScheduleOrImportEnabled()) Then
            ' The merge receives the parameter bounds as given, not the truncated hours used for
            ' scheduling.
            Dim mergeParams As New MyriadLog.MergeAdvertLogsParams(params.FirstHourUtc, params.LastHourUtc, True, params.CurrentUser, params.Reason) With {.SingleProgress = params.MergeAdvertsProgress}
            Dim mergeResult = Await PlayoutLog.MergeAdvertLogAsync(mergeParams, MyriadLog.ImportLogReportingEnum.ReportAdvertLogProgress, params.Progress)
            If Not mergeResult.Success Then
                ' SchedulingResult stays True, and the export step is skipped.
                result.FailureReason = String.Format(My.Resources.DatabaseResources.FailedToMergedAdvertsFor0UtcText, params.FirstHourUtc)
                Return result
            End If
        End If
        If params.SendToStationExports Then
            Dim exportParams As New StationExports.SendToStationExportsParams With {.StartDateUtc = params.FirstHourUtc, .EndDateUtc = params.LastHourUtc,
                                                                                   .Stations = params.SendToStationExportsOrder, .ReadLogProgress = params.StationExportsProgress}
            ' The cancellation token reaches the exporter, but the merge call above takes none.
            Dim numberLogs = Await New StationExports.StationExporter(MyriadDatabase, PlayoutLog.StationInfo).SendToStationExportsAsync(exportParams, ct)
            ' A Nothing exporter result or an empty message leaves the result unchanged, because a
            ' Nothing string is not greater than "".
            If numberLogs?.FailOrExceptionMessage() > "" Then result.FailureReason = numberLogs.FailOrExceptionMessage()
        End If
        Return result
    End Function

    Public Function Schedule(params As AutoScheduleParams) As AutoScheduleResult
        ' Blocks the calling thread until the schedule finishes, with no cancellation, and runs
        ' only the scheduling step without merging or exporting.
        Return AutoScheduleAsync(params, CancellationToken.None).GetAwaiter.GetResult
    End Function

    ''' <summary> Load a standard scheduling preset into the ScheduleLogSettings.</summary>
    Public Function LoadScheduleLogSettingsPreset(presetName As String) As ScheduleLogSettings
        If PlayoutLog Is Nothing Then Return Nothing
        ' The preset is read from the station setting named "SchedulingPreset." followed by the
        ' preset name, defaulting to "" when absent.
        Dim logSettings = PlayoutLog.StationSettings(String.Format("SchedulingPreset.{0}", presetName), "")
        Try
            ' Properties absent from the stored JSON are set to their Json.NET defaults, and any
            ' exception while deserializing gives Nothing.
            Return JsonConvert.DeserializeObject(Of ScheduleLogSettings)(logSettings,
                                                                         New JsonSerializerSettings With {
                                                                         .DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate})
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


#End Region


End Class
