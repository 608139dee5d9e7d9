' Schedules adverts into the advert breaks of one station's playout log over a span of hours, then
' optionally merges them into the scheduled log. A run deletes that span's old advert log files
' and stale rejections and loads every advert once. For each local day it then gathers the day's
' breaks hour by hour from the log, or from the hour's clock when the log has none. It fills the
' unlocked breaks through a chain of quota, filter and rule-check methods, orders each break,
' writes the day's advert log file and stores rejected placements. Shared state lives in fields:
' station settings and limits, the open playout log, the advert list, and log lines buffered per
' hour that the public entry point writes out whatever the outcome. Progress flows through three
' progress items, so a caller assigns Progress before starting in order to see it.
Imports GaldeLio.Common6
Imports BRCommon6 = GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports System.Text
Imports System.IO
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.Directory6
Imports Newtonsoft.Json
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports System.ComponentModel
Imports System.Threading

Namespace Adverts

    ''' <summary>
    ''' Holds one run's configuration and working state, so an instance serves one set of
    ''' parameters; calling it again re-reads settings and clears buffered log lines but keeps the
    ''' same parameters.
    ''' </summary>
    Public Class AdvertScheduler
        Implements IAdvertScheduler
        Implements INotifyPropertyChanged

#Region "SPECIAL VALUES OACH"

        '-------------------------   NOT FOR THE FAINT HEARTED   --------------------------

        '--------------------------------------------------------------------------------------
        '  Before we get on to actually scheduling...
        '  NB These values are implanted into the AppLogLines Dictionary
        '--------------------------------------------------------------------------------------

        Private Const LOG_SEP_1 As String = "--------------------------------------------------"
        ''' <summary>
        ''' LOG_SEP_1 frames each stage heading and the written-file notice in the buffered log;
        ''' LOG_SEP_2 frames each hour's scheduling heading.
        ''' </summary>
        Private Const LOG_SEP_2 As String = "##################################################"

        Public Const LOG_NOTES_START = 101

        '--------------------------------------------------------------------------------------
        Public Const ADVERT_SCHED_BASE As Integer = 0
        Private Const ADVERT_SCHED As Integer = 50
        ''' <summary>
        ''' Derived as ADVERT_SCHED_BASE + ADVERT_SCHED, i.e. 0 + 50 = 50, so the push range starts
        ''' where the 50-wide scheduling range ends.
        ''' </summary>
        Private Const ADVERT_PUSH_BASE As Integer = ADVERT_SCHED_BASE + ADVERT_SCHED
        Private Const ADVERT_PUSH As Integer = 50
        '--------------------------------------------------------------------------------------

#End Region

#Region "FRICTION SCHEDULING MODIFICATIONS"

        ''' <summary>
        ''' Whole-run progress item; created on the first assignment of Progress and advanced once
        ''' per finished day, e.g. after day 2 of 4 it reports 50.
        ''' </summary>
        Private _TotalProgress As BRCommon6.ProgressItem

        'item_type is 4 for items, 30 for Advert Line
        'wake addresses in [log] table will equal item_id for item_type=4 or advert_line_id for item_type 30


        Private _StationSettings As StationSettings
        ''' <summary>
        ''' Station whose attribute set (categories and collision details) is read; may differ from
        ''' the requested station. Set in the constructor and refreshed at the start of each run.
        ''' </summary>
        Private _AttributesStationId As Integer
        ''' <summary>
        ''' Station whose advert lines are read and validated; refreshed at the start of each run
        ''' like the attributes id.
        ''' </summary>
        Private _AdvertLinesStationId As Integer
        ''' <summary>
        ''' True when the station's enabler code reports SchedulePlus; passed to the clock
        ''' assignment lookup used when an hour has no breaks in the log.
        ''' </summary>
        Private _SchedulerPlusMode As Boolean
        Private _Params As AdvertScheduleParams

        ''' <summary>
        ''' Playout log opened at the start of each run and shut down in that run's Finally block,
        ''' so it is only usable while a run is in progress.
        ''' </summary>
        Private _Log As MyriadLog

        ''' <summary>
        ''' Station-wide limit flags, true only when the setting is enabled and its value is
        ''' positive; a break's own JSON settings take precedence over both.
        ''' </summary>
        Private _UseMaxBreakDuration As Boolean
        Private _UseMaxAdsInBreak As Boolean

        ''' <summary>
        ''' Buffered log lines keyed by bucket: -1 for day-level messages, 0 to 23 for each local
        ''' hour, 999 for closing summaries. The constructor creates exactly these 26 keys, so
        ''' AddToAppLog with any other key throws KeyNotFoundException. Sorting by key when flushing
        ''' puts general lines first, then hours, then the summary.
        ''' </summary>
        Private _AppLogLines As New Dictionary(Of Integer, List(Of String))
        ''' <summary>
        ''' Every advert for the advert-lines station, loaded once per run before the day loop; the
        ''' lookup of locked log adverts and each day's candidate list both read it.
        ''' </summary>
        Private _AllAdverts As List(Of Advert)

        Private _MyriadDatabase As MyriadDatabase

        ''' <summary>
        ''' Create a new Advert Scheduler Object
        ''' </summary>
        ''' <param name="database"></param>
        ''' <param name="params"></param>
        Public Sub New(database As MyriadDatabase, params As AdvertScheduleParams)

            _MyriadDatabase = database
            _Params = params

            ' Resolved here as well as at run start, so these ids are usable before the first run.
            _AttributesStationId = database.GetStationAttributesId(_Params.StationId)
            _AdvertLinesStationId = database.GetStationAdvertLinesId(_Params.StationId)

            ' Creates buckets -1 through 23 (25 lists) and then 999; hour buckets use the local
            ' hour of a break.
            For n = -1 To 23
                _AppLogLines.Add(n, New List(Of String))
            Next
            _AppLogLines.Add(999, New List(Of String))

        End Sub

#Region "Progress Properties"


        ''' <summary>
        ''' Raises PropertyChanged only when the new item differs by Equals; the Progress setter can
        ''' also create this item directly without raising it.
        ''' </summary>
        Public Property CurrentProgress As GaldeLio.Common6.ProgressItem Implements IAdvertScheduler.CurrentProgress
            Set(value As GaldeLio.Common6.ProgressItem)
                If _CurrentProgress Is Nothing OrElse Not _CurrentProgress.Equals(value) Then
                    _CurrentProgress = value
                    NotifyPropertyChanged("CurrentProgress")
                End If
            End Set
            Get
                Return _CurrentProgress
            End Get
        End Property
        Private _CurrentProgress As BRCommon6.ProgressItem

        ''' <summary>
        ''' Handed to the log's remove and merge operations as their per-operation progress; no
        ''' change notification is raised for it.
        ''' </summary>
        Public Property SingleProgress As BRCommon6.ProgressItem Implements IAdvertScheduler.SingleProgress
            Set(value As GaldeLio.Common6.ProgressItem)
                _SingleProgress = value
            End Set
            Get
                Return _SingleProgress
            End Get
        End Property
        Private _SingleProgress As BRCommon6.ProgressItem

        ''' <summary>
        ''' Each Nothing argument leaves that field unchanged, so callers can update caption, value
        ''' or state independently; nothing happens when no item has been assigned.
        ''' </summary>
        Private Sub SetSingleProgress(text As String, value As Double?, success As GaldeLio.Common6.ProgressItem.SuccessEnum?)

            If Not _SingleProgress Is Nothing Then

                If text IsNot Nothing Then _SingleProgress.Caption = text
                If value IsNot Nothing Then _SingleProgress.Progress = value.Value
                If success IsNot Nothing Then _SingleProgress.Success = success.Value

            End If

        End Sub


        ''' <summary>
        ''' When a different non-null progress class is assigned, the total and current items are
        ''' created if needed and registered with it as actions. They are the same item objects each
        ''' time, so assigning another class registers the existing items there too. Assigning an
        ''' equal value does nothing.
        ''' </summary>
        Public Property Progress As BRCommon6.ProgressClass
            Set(value As BRCommon6.ProgressClass)
                If _Progress Is Nothing OrElse Not _Progress.Equals(value) Then

                    _Progress = value

                    If Not _Progress Is Nothing Then
                        If _TotalProgress Is Nothing Then _TotalProgress = New GaldeLio.Common6.ProgressItem()
                        _Progress.AddAction(_TotalProgress)
                        If _CurrentProgress Is Nothing Then _CurrentProgress = New GaldeLio.Common6.ProgressItem()
                        _Progress.AddAction(_CurrentProgress)
                    End If

                    NotifyPropertyChanged("Progress")

                End If
            End Set

            Get
                Return _Progress
            End Get
        End Property
        Private _Progress As BRCommon6.ProgressClass

        ''' <summary>
        ''' Same partial-update rule as SetSingleProgress, applied to the per-step item.
        ''' </summary>
        Private Sub SetCurrentProgress(text As String, value As Double?, success As GaldeLio.Common6.ProgressItem.SuccessEnum?)

            If Not _CurrentProgress Is Nothing Then

                If text IsNot Nothing Then _CurrentProgress.Caption = text
                If value IsNot Nothing Then _CurrentProgress.Progress = value.Value
                If success IsNot Nothing Then _CurrentProgress.Success = success.Value

            End If

        End Sub

        ''' <summary>
        ''' Same partial-update rule, applied to the whole-run item.
        ''' </summary>
        Private Sub SetTotalProgress(text As String, value As Double?, success As GaldeLio.Common6.ProgressItem.SuccessEnum?)

            If Not _TotalProgress Is Nothing Then

                If text IsNot Nothing Then _TotalProgress.Caption = text
                If value IsNot Nothing Then _TotalProgress.Progress = value.Value
                If success IsNot Nothing Then _TotalProgress.Success = success.Value

            End If

        End Sub

#End Region

#End Region

#Region "N O T I F Y   P R O P C H A N G"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged with this instance as sender and the given property name.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region

#Region "Schedule Adverts"

        ''' <summary>
        ''' Any exception from the run becomes a failed BooleanResult rather than propagating. The
        ''' Finally block writes the buffered lines to an application log, in a folder under the
        ''' database's log location named for this machine. It does so after success, failure,
        ''' cancellation or an early return alike.
        ''' </summary>
        Public Async Function ScheduleAdvertsAsync(ct As CancellationToken) As Task(Of BRCommon6.BooleanResult) Implements IAdvertScheduler.ScheduleAdvertsAsync

            Try

                Return Await ScheduleAdvertsInternalAsync(ct)

            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                Return New BRCommon6.BooleanResult(ex)
            Finally

                Dim advertAppLog As AppLog = New AppLog()
                advertAppLog.SetupLogging(Path.Combine(_MyriadDatabase.FileLocations.Logs, "Advert Scheduling v6"), My.Computer.Name.ToUpper, AppLog.FileFlags.Normal Or AppLog.FileFlags.FilterMethods, True)

                ' Ordering by key writes bucket -1 first, then hours 0 to 23, then 999, whatever
                ' order the lines were added in.
                For Each kvp In (From k In _AppLogLines Order By k.Key)
                    Dim llog As New List(Of AppLogItemStruct)
                    For Each s As String In _AppLogLines(kvp.Key)
                        ' Each buffered line becomes a Database-sourced entry with an empty method
                        ' name; the line already carries its ": " prefix from AddToAppLog.
                        llog.Add(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.Database, "", s))
                    Next
                    advertAppLog.AddRange(llog)
                Next

            End Try

        End Function

#Region "Schedule Adverts Async Version"

        ''' <summary>
        ''' Returns a failed result for missing parameters or database, a failed file deletion,
        ''' cancellation, or a failed removal or merge; otherwise the shared true result.
        ''' </summary>
        Private Async Function ScheduleAdvertsInternalAsync(ct As CancellationToken) As Task(Of BRCommon6.BooleanResult)

            ___BRDebug.EnterMethod2(DebugMode.Verbose, "")

            If _Params Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Verbose, "No params")
                Return New BRCommon6.BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.NoAdvertSchedulingParametersWereSpecifiedText}

            End If

            If _MyriadDatabase Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Verbose, "No database")
                Return New BRCommon6.BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.NoMyriadDatabaseWasSpecifiedText}

            End If

            ' Records the whole parameter set as JSON in the verbose trace so a run can be matched
            ' to its inputs.
            ___BRDebug.Append($"Params: '{JsonConvert.SerializeObject(_Params)}'", DebugMode.Verbose, DebugIndent.None)

            Dim dayAdvertBreaks As New Dictionary(Of Integer, List(Of AdvertSchedulerBreak))


            ' Empties every bucket without removing keys, so a second run on the same instance
            ' starts with no lines from the previous one.
            For Each kvp In _AppLogLines
                _AppLogLines(kvp.Key).Clear()
            Next

            SetTotalProgress(My.Resources.SchedulingResources.CreatingAdvertLogsText, 0, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)

            AddToAppLog(-1, "", My.Resources.SchedulingResources.DeletingRenamingExistingAdvertLogsText)
            SetCurrentProgress(My.Resources.SchedulingResources.ErasingOldAdvertLogsText, 0, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)

            ' Settings and station ids are re-read per run so changes made since construction take
            ' effect; Diagnostic depends on _StationSettings being set here.
            _StationSettings = _MyriadDatabase.GetStationSettings(_Params.StationId, True)
            _AttributesStationId = _MyriadDatabase.GetStationAttributesId(_Params.StationId)
            _AdvertLinesStationId = _MyriadDatabase.GetStationAdvertLinesId(_Params.StationId)

            ' A station limit applies only if enabled with a positive value; e.g. enabled with a
            ' zero duration leaves breaks unlimited unless a break sets its own maximum.
            _UseMaxBreakDuration = _StationSettings.Scheduling.LimitMaxAdvertBreakDuration AndAlso _StationSettings.Scheduling.MaxAdvertBreakDuration > TimeSpan.Zero
            _UseMaxAdsInBreak = _StationSettings.Scheduling.LimitMaxAdvertsInBreak AndAlso _StationSettings.Scheduling.MaxAdvertsInBreak > 0

            ' A missing enabler code leaves SchedulePlus mode off.
            Dim stationCode = Await _MyriadDatabase.ReadStationEnablerCodeAsync(_Params.StationId, False, False, True)
            _SchedulerPlusMode = stationCode IsNot Nothing AndAlso stationCode.SchedulePlus

            Dim logDay As DateTime = _Params.FirstHourToScheduleLocal.Date
            ' Covers every local date from the first to the last requested hour inclusive; e.g.
            ' 22:00 one day to 01:00 the next clears both days' files.
            While logDay <= _Params.LastHourToScheduleLocal.Date

                SetCurrentProgress(String.Format(My.Resources.DatabaseResources.ErasingOldAdvertLogFilesForValueText, logDay.ToString("dddddd")), 50, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)

                For Each logFile In _StationSettings.AdvertLogs.GetLogFilenames(logDay, False)
                    ' Only existing files are deleted; the first deletion that throws stops the
                    ' whole run before any scheduling.
                    If CheckFileExists(logFile) Then
                        Try
                            DFSDelete(logFile)
                            AddToAppLog(-1, "", String.Format(My.Resources.DatabaseResources.DeletedExistingAdvertLogFileValueText, logFile))
                        Catch ex As Exception
                            Dim errorText As String = ___BRDebug.ReportError($"deleting the existing Advert Log File '{logFile}'", ex, True, False)
                            AddToAppLog(-1, "", errorText)
                            SetCurrentProgress(Nothing, Nothing, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure)
                            ___BRDebug.ExitMethod2(DebugMode.Verbose, "Exit, failed to delete log files")
                            Return New BRCommon6.BooleanResult(errorText, ex)
                        End Try
                    End If
                Next

                logDay = logDay.AddDays(1)

            End While

            SetCurrentProgress(Nothing, Nothing, GaldeLio.Common6.ProgressItem.SuccessEnum.Success)

            'For consistency with items, first we remove old rejections
            Dim rrResult = Await _MyriadDatabase.RemoveRejectedItemsAsync(_Params.StationId, _Params.FirstHourToScheduleUtc, _Params.LastHourToScheduleUtc, MyriadItemTypes.Advert)

            ' In diagnostic mode an entry holding only ": " separates the file clean-up lines from
            ' the break-scanning lines.
            If Diagnostic Then AddToAppLog(-1, "", "")

            SetCurrentProgress("", 0, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)
            SetTotalProgress(Nothing, 10, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)

            If Diagnostic Then AddToAppLog(-1, "", My.Resources.DatabaseResources.ScanningScheduledLogForAdvertBreaksText)

            ' Opened here and closed in the Finally block of the following Try; every read,
            ' remove, merge and flag call below uses this instance.
            _Log = _MyriadDatabase.GetPlayoutLog(_Params.StationId, True)

            Dim dayCount As Integer = 1
            ' Counts UTC dates inclusive for the total progress bar; e.g. a first hour on day 1
            ' and a last hour on day 3 gives 3, so each finished day adds about 33 percent.
            Dim totalDays As Integer = (_Params.LastHourToScheduleUtc.Date - _Params.FirstHourToScheduleUtc.Date).Days + 1

            ' False only when the merge fails; it sets the progress success state and the return
            ' value.
            Dim OK As Boolean = False
            ' Set only when the merge reports failure; becomes the fail message returned at the
            ' end.
            Dim mergeFailText As String = Nothing

            Try

                ' Must finish before the day loop: the locked-advert lookup below and
                ' FillDayAdvertBreaksExAsync both read _AllAdverts.
                Await ReadAllAdvertsAsync()

                ' One connection serves all break time rewrites across every day; rejected-item
                ' writes open their own connection.
                Using connection As SqlClient.SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    Dim day As DateTime = _Params.FirstHourToScheduleLocal.Date
                    While day <= _Params.LastHourToScheduleLocal.Date

                        ' Cancellation is polled before each day, before each hour and after each
                        ' day's fill; each point logs, marks the current step failed and returns
                        ' without writing that day's file or rejections.
                        If ct.IsCancellationRequested Then
                            Dim cancelText = Localisation.My.Resources.GeneralResources.CancelledText
                            AddToAppLog(-1, "", cancelText)
                            SetCurrentProgress(Nothing, Nothing, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure)
                            ___BRDebug.ExitMethod2(DebugMode.Verbose, "Exit, cancelled during date loop")
                            Return New BRCommon6.BooleanResult() With {.FailMessage = cancelText}
                        End If

                        ' Reused per day; after the loop it still holds the final day's breaks,
                        ' and the merge condition further down tests those.
                        dayAdvertBreaks.Clear()

                        'Read the Advert Breaks for the day

                        Dim firstHourToRead As Integer = If(day = _Params.FirstHourToScheduleLocal.Date, _Params.FirstHourToScheduleLocal.Hour, 0)
                        ' Only the first and last days are partial; e.g. a span from 22:00 to
                        ' 03:00 the next day reads hours 22 to 23, then 0 to 3.
                        Dim lastHourToRead As Integer = If(day = _Params.LastHourToScheduleLocal.Date, _Params.LastHourToScheduleLocal.Hour, 23)

                        For hour As Integer = firstHourToRead To lastHourToRead

                            If ct.IsCancellationRequested Then
                                Dim cancelText = Localisation.My.Resources.GeneralResources.CancelledText
                                AddToAppLog(-1, "", cancelText)
                                SetCurrentProgress(Nothing, Nothing, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure)
                                ___BRDebug.ExitMethod2(DebugMode.Verbose, "Exit, cancelled during date loop")
                                Return New BRCommon6.BooleanResult() With {.FailMessage = cancelText}
                            End If

                            Dim hourLocal = day.AddHours(hour)
                            Dim breaks As New List(Of AdvertSchedulerBreak)
                            Dim lastBreakTime As New DateTime

                            Dim chunk As String = String.Format(Localisation.My.Resources.GeneralResources.ReadingAdBreaksValueAndTimeText, hourLocal.ToShortDateString, hour.ToString("D2"))
                            ' Fraction of the day's hours read so far; e.g. hours 6 to 10 at hour
                            ' 8 gives 2 / 4 * 100 = 50.
                            SetCurrentProgress(chunk, (hour - firstHourToRead) / (lastHourToRead - firstHourToRead) * 100, Nothing)

                            ' The two sequences bound every log entry of this UTC hour, from its
                            ' start index to its last index.
                            Dim hourSequence = MyriadLog.GetSequenceWithHourStartIndex(hourLocal.ToUniversalTime)
                            Dim lastSequence = MyriadLog.GetSequenceWithLastIndex(hourLocal.ToUniversalTime)

                            'Note: The hour sequence read list number 0 will be from the latest version of the log.
                            'NB from 3 May 2016 - breaks are item type 4 (with info[10]=1) or 14

                            Dim filterClause As String = $" ItemType IN ({CInt(MyriadItemTypes.BreakAdvert)},{CInt(MyriadItemTypes.Clock_OBSOLETE)}) "
                            ' Only break-type entries are returned, including the older clock
                            ' type; the trailing True is passed through to the log's reader.
                            Dim items As LogItems = _Log.ReadItems(hourSequence, lastSequence, LogItemAdditionalInfoEnum.None, filterClause, True)

                            ' An hour with no break entries takes its breaks from the assigned
                            ' clock and is stored even when the clock yields none, so the fill
                            ' step still sees the hour.
                            If Not HasItems(items) Then
                                breaks = Await GetBreaksFromClockAsync(hourLocal.ToUniversalTime)
                                dayAdvertBreaks.Add(hour, breaks)
                                Continue For
                            End If

                            Dim lastBreak As AdvertSchedulerBreak = Nothing

                            For Each itm As LogItem In items
                                Select Case itm.ItemType
                                    Case MyriadItemTypes.BreakAdvert, MyriadItemTypes.Clock_OBSOLETE

                                        ' Break reference times are stored in UTC; the comparisons
                                        ' below use local time.
                                        Dim breakTimeLocal As DateTime = itm.ReferenceDateTimeUtc.ToLocalTime

                                        ' Entries with no reference time are ignored, and
                                        ' consecutive entries with the same time merge into one
                                        ' break, because lastBreakTime only resets on a non-break
                                        ' entry.
                                        If breakTimeLocal > DateTime.MinValue AndAlso breakTimeLocal <> lastBreakTime Then

                                            ' A break timed exactly at midnight or at the top of
                                            ' its hour gets a distinct time: hour start plus one
                                            ' minute per break already found. E.g. the third such
                                            ' break in hour 14 becomes 14:02. That time is written
                                            ' back to the log row, so later reads see the same
                                            ' distinct times.
                                            If breakTimeLocal.TimeOfDay = TimeSpan.Zero Or breakTimeLocal.TimeOfDay = TimeSpan.FromHours(hour) Then

                                                breakTimeLocal = hourLocal.AddMinutes(breaks.Count)

                                                Try
                                                    Using cmd = connection.CreateCommand
                                                        cmd.CommandText = "UPDATE [Log] Set ReferenceDateUtc=@RefDateUtc,LastModifiedDateUtc=GETUTCDATE() WHERE Reference=@LogRef"
                                                        cmd.Parameters.AddWithValue("@RefDateUtc", breakTimeLocal.ToUniversalTime)
                                                        cmd.Parameters.AddWithValue("@LogRef", itm.Reference)
                                                        ' Retried with arguments 5 and 250; if it still
                                                        ' fails, the error is only reported and the break
                                                        ' keeps the adjusted time in memory.
                                                        Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)
                                                    End Using
                                                Catch ex As Exception
                                                    ___BRDebug.ReportError(String.Format("updating the Break Reference time for item {0} to {1}", itm.Reference, breakTimeLocal.ToUniversalTime), ex, True, False)
                                                End Try

                                            End If

                                            lastBreakTime = breakTimeLocal

                                            ' Break time is cut to whole seconds; category comes
                                            ' from Information(2) with negatives clamped to 0, and
                                            ' 0 later means no category check in TryStuffAdvert.
                                            Dim b As New AdvertSchedulerBreak With {
                                                .BreakReferenceDateUtc = lastBreakTime.ToUniversalTime(),
                                                .BreakTime = RoundDownToSecond(lastBreakTime.TimeOfDay),
                                                .LogHour = hour,
                                                .BreakCategory = Max(CInt(itm.Information(2)), 0)}

                                            ' Per-break limits from the entry's JSON override
                                            ' station limits in Break_WouldExceedMaxDuration and
                                            ' Break_WouldExceedMaxAdverts; unreadable JSON is
                                            ' ignored and the break falls back to station limits.
                                            If itm.Settings > "" Then
                                                Try
                                                    Dim settingsInfo = JsonConvert.DeserializeObject(Of AdvertBreakSettings)(itm.Settings)
                                                    b.MaxBreakDuration = settingsInfo.MaxBreakDuration
                                                    b.MaxAdvertsInBreak = settingsInfo.MaxAdvertsInBreak
                                                Catch

                                                End Try

                                            End If

                                            breaks.Add(b)

                                            lastBreak = b

                                        End If

                                        If lastBreak IsNot Nothing Then

                                            ' Hours at or before the lock time keep what the log
                                            ' already holds: a good or pending-media entry is
                                            ' matched to an advert by MediaId and added to the
                                            ' current break, which is then marked locked.
                                            If hourLocal <= _Params.AdvertsLockedBeforeDateTimeUtc.ToLocalTime AndAlso
                                                    (itm.ItemStatus = LogItemStatusEnum.Good Or itm.ItemStatus = LogItemStatusEnum.PendingMedia) Then

                                                Dim logAdvert = _AllAdverts.Where(Function(a) a.MediaId = itm.MediaId).FirstOrDefault
                                                ' An entry with no matching advert is skipped, and
                                                ' the break stays unlocked unless another entry
                                                ' locks it.
                                                If logAdvert Is Nothing Then Continue For

                                                Dim advertInfoEx As New AdvertInfo() With {.Advert = logAdvert}
                                                ' The fresh AdvertInfo records one existing play in
                                                ' this hour; locked breaks are excluded from
                                                ' filling, range stuffing and reordering.
                                                advertInfoEx.AlreadyScheduledInfo(hour) += 1

                                                lastBreak.AdvertInfos.Add(advertInfoEx)

                                                lastBreak.IsLocked = True

                                            End If

                                        End If

                                    Case Else
                                        ' Any other entry type resets the duplicate check, so a
                                        ' break time seen again after it starts a new break.
                                        lastBreakTime = New DateTime

                                End Select
                            Next

                            SetCurrentProgress(MyriadMediaEngineCore6.My.Resources.ItemTypeResources.SchedulingAdvertsText, Nothing, Nothing)

                            'If a hr has no break, an empty lst will exist. This gives set-up data for jiggling. 
                            'If there is a clock there will be a List Of Advert Schedule Breaks but with no breaks
                            If breaks.Count > 0 Then dayAdvertBreaks.Add(hour, breaks)

                        Next


                        'OK, try now to actually find Advert Break

                        Await FillDayAdvertBreaksExAsync(day, dayAdvertBreaks, ct)

                        ' FillDayAdvertBreaksExAsync returns False on cancellation but that value
                        ' is not read; this check performs the actual exit.
                        If ct.IsCancellationRequested Then
                            Dim cancelText = Localisation.My.Resources.GeneralResources.CancelledText
                            AddToAppLog(-1, "", cancelText)
                            SetCurrentProgress(Nothing, Nothing, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure)

                            ___BRDebug.ExitMethod2(DebugMode.Verbose, "Exit, cancelled during date loop")

                            Return New BRCommon6.BooleanResult() With {.FailMessage = cancelText}
                        End If

                        'Good place to write the day's adverts log file, enabling the user to see what has been placed so far,
                        'even if he has to cancel later in the day.
                        'If breaks have been found
                        If _Params.CreateLogFiles AndAlso dayAdvertBreaks.Count > 0 Then
                            ' Log files are written per day, right after filling, so a cancelled
                            ' run still leaves files for completed days; a write error goes to the
                            ' 999 bucket and the run continues.
                            SetCurrentProgress(My.Resources.DatabaseResources.WritingAdvertLogFilesText, Nothing, Nothing)
                            Try
                                WritePrimaryAdvertLogFile(day, dayAdvertBreaks)
                            Catch ex As Exception
                                AddToAppLog(999, "", String.Format(My.Resources.DatabaseResources.ErrorWritingAdvertLogFilesForValueErrorText, day, ex.Message))
                            End Try
                        End If

                        'Save the RejectedItem information to AdvertsInfo

                        Try
                            ' All of the day's rejections are written in one transaction on a
                            ' separate synchronous connection; if any write throws, the
                            ' transaction is disposed uncommitted and so rolled back, and the
                            ' error is only reported.
                            Using dbConnection As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                                Using trans = dbConnection.BeginTransaction
                                    For Each kvp In dayAdvertBreaks
                                        For Each b In kvp.Value
                                            ' Only breaks that collected rejections through
                                            ' AddToRejectedItems are written.
                                            If b.RejectedItems IsNot Nothing AndAlso b.RejectedItems.Any Then
                                                SetCurrentProgress(String.Format(My.Resources.DatabaseResources.WritingTestedAdvertInfoValueText, b.BreakReferenceDateUtc.ToLocalTime.ToString("g")), Nothing, Nothing)
                                                _MyriadDatabase.AdvertsStorage.WriteBreakTestedRejectedItems(b, dbConnection, trans)
                                            End If
                                        Next
                                    Next
                                    trans.Commit()
                                End Using
                            End Using
                        Catch ex As Exception
                            ___BRDebug.ReportError("opening a connection to the database to write the Rejected advert Item information", ex, True, False)
                        End Try

                        ' dayCount starts at 1, so after the first of 4 days this reports 25.
                        SetTotalProgress(My.Resources.DatabaseResources.CreatingAdvertBreaksText, dayCount / totalDays * 100, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)
                        dayCount += 1

                        day = day.AddDays(1)

                    End While

                    ' Removal and merge run only when requested and when the last day processed
                    ' produced breaks; otherwise the Else branch flags the hours without merging.
                    If _Params.MergeIntoScheduleLog AndAlso dayAdvertBreaks.Count > 0 Then

                        SetTotalProgress(My.Resources.DatabaseResources.RemovingOldAdvertBreaksText, Nothing, Nothing)
                        SetSingleProgress(My.Resources.DatabaseResources.RemovingOldAdvertBreaksText, 20, Nothing)

                        ' Removal never starts at or before the current UTC hour: e.g. at 10:25 a
                        ' requested start of 08:00 becomes 11:00, while a start of 13:00 is kept.
                        Dim removeStart As DateTime = If(_Params.RequestedStartTimeUtc <= RoundDownToHour(DateTime.UtcNow), RoundDownToHour(DateTime.UtcNow).AddHours(1), _Params.RequestedStartTimeUtc)
                        Dim removeParams As New MyriadLog.RemoveAdvertsParams(removeStart, _Params.RequestedEndTimeUtc, False, _MyriadDatabase.CurrentUser, _Params.Reason)
                        ' Keeps the rejection records written above while old adverts are removed.
                        removeParams.PreserveRejectedItems = True

                        Dim removeResult = Await _Log.RemoveAdvertsAsync(removeParams, SingleProgress, True)

                        ' A failed removal is recorded in the log history and ends the run before
                        ' merging; the Finally block still shuts the log down.
                        If Not removeResult.Success Then
                            _Log.LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, removeParams.FirstHourUtc, removeParams.LastHourUtc, My.Resources.DatabaseResources.FailedToRemoveAnyPreviousAdvertsText, DirectoryEventStatusEnum.Failure)
                            ___BRDebug.ExitMethod2(DebugMode.Verbose, "failed to remove")
                            Return New BRCommon6.BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.PreviousAdvertsCouldNotBeRemovedFromScheduledLogText}
                        End If

                        SetTotalProgress(My.Resources.DatabaseResources.RemovingOldAdvertBreaksText, Nothing, Nothing)
                        SetSingleProgress(My.Resources.DatabaseResources.RemovingOldAdvertBreaksText, 100, Nothing)

                        'Next we merge the the Adverts just scheduled into the schedule log
                        Dim mergeParams As New MyriadLog.MergeAdvertLogsParams(_Params.RequestedStartTimeUtc, _Params.RequestedEndTimeUtc, True, _MyriadDatabase.CurrentUser, _Params.Reason)

                        ' The merge covers the full requested span, unlike removal, which may
                        ' start later.
                        SetTotalProgress(My.Resources.DatabaseResources.MergingAdvertBreaksText, Nothing, Nothing)
                        SetSingleProgress(My.Resources.DatabaseResources.MergingAdvertBreaksText, 0, Nothing)

                        mergeParams.SingleProgress = SingleProgress
                        mergeParams.OverWriteExistingBreaks = False 'NB User decides this by selecting an option in the Schedule Progress window.

                        ' The merge reports through Progress; its Success decides the final result
                        ' and the final progress states.
                        Dim mergeResult = Await _Log.MergeAdvertLogAsync(mergeParams, MyriadLog.ImportLogReportingEnum.ProgressActionOnly, Progress)
                        OK = mergeResult.Success

                        ' A successful merge that placed nothing still flags each requested UTC
                        ' hour as merged, both ends included; e.g. 10:00 to 12:00 flags 3 hours.
                        If mergeResult.Success AndAlso mergeResult.TotalAdvertsMerged = 0 Then
                            'If the returned TotalAdvertsMerged = 0 then set a Flag in each hour in the selected range to force the system to read schedule logs in future
                            Dim insertHour As DateTime = _Params.RequestedStartTimeUtc
                            While insertHour <= _Params.RequestedEndTimeUtc
                                Dim seq = LogItemSequence.GetSequenceBaseFromUtcDateTime(insertHour)
                                _Log.SetHourEditFlags(seq, LogItemFlagsEnum.HourAdvertsMerged)
                                insertHour = insertHour.AddHours(1)
                            End While
                        End If

                        ' Both outcomes append the merge's results string to the 999 bucket; only
                        ' a failure also keeps it as the return message.
                        If mergeResult.Success Then
                            SetSingleProgress(Nothing, 100, Nothing)
                            AddToAppLog(999, "", mergeResult.GetResultsString)
                        Else
                            mergeFailText = mergeResult.GetResultsString
                            AddToAppLog(999, "", mergeResult.GetResultsString)
                        End If

                    Else

                        ' Without a merge the run counts as successful, and every requested hour
                        ' gets the same merged flag as above.
                        OK = True
                        Dim insertHour As DateTime = _Params.RequestedStartTimeUtc
                        While insertHour <= _Params.RequestedEndTimeUtc
                            Dim seq = LogItemSequence.GetSequenceBaseFromUtcDateTime(insertHour)
                            _Log.SetHourEditFlags(seq, LogItemFlagsEnum.HourAdvertsMerged)
                            insertHour = insertHour.AddHours(1)
                        End While
                    End If

                End Using

            Finally
                ' The null-conditional call covers the case where the log was never assigned.
                _Log?.Shutdown()
            End Try

            ' Final states on all three items follow OK, so a failed merge shows as failure even
            ' though scheduling itself completed.
            SetCurrentProgress(Localisation.My.Resources.GeneralResources.TidyingUpText, 100, If(OK, GaldeLio.Common6.ProgressItem.SuccessEnum.Success, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure))
            SetSingleProgress(Localisation.My.Resources.GeneralResources.TidyingUpText, 100, If(OK, GaldeLio.Common6.ProgressItem.SuccessEnum.Success, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure))

            Dim s As String = My.Resources.SchedulingResources.CompletedSchedulingAdvertLogsText
            SetTotalProgress(s, 100, If(OK, GaldeLio.Common6.ProgressItem.SuccessEnum.Success, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure))
            SetCurrentProgress(s, 100, If(OK, GaldeLio.Common6.ProgressItem.SuccessEnum.Success, GaldeLio.Common6.ProgressItem.SuccessEnum.Failure))
            AddToAppLog(999, "", s)

            ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
            ' On failure the merge's results text is the message; on success the shared true
            ' result is returned.
            If Not OK Then Return New BRCommon6.BooleanResult() With {.FailMessage = mergeFailText}
            Return BRCommon6.BooleanResult.TrueResult

        End Function

#End Region

#End Region

#Region "Helper Methods"

        ''' <summary>
        ''' Reads the settings loaded at run start; before the first run _StationSettings is Nothing
        ''' and this throws NullReferenceException.
        ''' </summary>
        Private ReadOnly Property Diagnostic As Boolean
            Get
                Return _StationSettings.Scheduling.AdvertsDiagnosticMode
            End Get
        End Property

        ''' <summary>
        ''' Format an Advert Id (MediaId) as an invariant string, padded on the left with zeros to align with the maximum possible MediaId found in the database 
        ''' </summary>
        ''' <param name="id"></param>
        ''' <returns></returns>
        Private Function FormatMediaId(id As Integer) As String
            ' Pads to the digit count of the database's largest MediaId; PadLeft without a
            ' character pads with spaces, e.g. a largest id of 12345 and id 42 give "   42".
            Return ToInvariantString(id).PadLeft(ToInvariantString(_MyriadDatabase.MaxMediaId).Length)
        End Function

        ''' <summary>
        ''' The key must be -1, 0 to 23 or 999; the entry is prefix, ": ", message, so an empty
        ''' prefix yields ": message".
        ''' </summary>
        Private Sub AddToAppLog(hour As Integer, strPrefix As String, message As String)

            _AppLogLines(hour).Add(strPrefix & ": " & message)

        End Sub

        ''' <summary>
        ''' Returns "" for a null info; otherwise the padded id and quoted title used in the advert
        ''' lines of the buffered log.
        ''' </summary>
        Private Function GetItemTitleForAppLog(advertinfoex As AdvertInfo) As String

            Dim s As String = ""

            If advertinfoex IsNot Nothing Then
                s = $"{FormatMediaId(advertinfoex.Advert.MediaItem.MediaId)} - '{advertinfoex.Advert.MediaItem.ItemTitle}'"
            End If

            Return s

        End Function

#End Region

#Region "Advert Info Methods"

        ''' <summary>
        ''' Creates the break's list on first use and skips a rejection already in it by Contains,
        ''' which uses RejectedItem's equality, so a repeated identical rejection is stored once.
        ''' </summary>
        Private Shared Sub AddToRejectedItems(advertbreak As AdvertSchedulerBreak, newRejectedItem As GaldeLio.MyriadDatabaseCore6.Schedule.RejectedItem)
            If advertbreak IsNot Nothing Then
                If newRejectedItem IsNot Nothing Then
                    With advertbreak
                        If .RejectedItems Is Nothing Then advertbreak.RejectedItems = New List(Of RejectedItem)
                        If Not .RejectedItems.Contains(newRejectedItem) Then .RejectedItems.Add(newRejectedItem)
                    End With
                End If
            End If
        End Sub

        ''' <summary>
        ''' True when the advert lacks the break's category attribute for the attributes station,
        ''' and the refusal is logged in the break's hour bucket; TryStuffAdvert calls it only for
        ''' categories above 0.
        ''' </summary>
        Private Function Advert_WrongCategory(info As AdvertInfo, [break] As AdvertSchedulerBreak) As Boolean

            Dim result As Boolean = False

            ' Not in the right category and we are told not to add it
            If Not info.Advert.MediaItem.HasAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, [break].BreakCategory) Then
                AddToAppLog([break].LogHour, "", String.Format(My.Resources.DatabaseResources.AdvertValueNotAddedToBreakValueWrongCategoryForBreakCategoryText, GetItemTitleForAppLog(info), [break].BreakTime))
                result = True
            End If

            Return result

        End Function

        ''' <summary>
        ''' Builds the scheduling view of an advert from its first line: categories, collision
        ''' details, and top or tail role. A line using a tail media item makes the advert a top and
        ''' loads that item. Position FirstInBreak sets top, LastInBreak sets tail and Automatic
        ''' sets neither.
        ''' </summary>
        Private Function CreateAdvertInfo(sourceAdvert As Advert) As AdvertInfo

            Dim info As New AdvertInfo()
            ' Lines.First throws for an advert with no lines; FillDayAdvertBreaksExAsync filters
            ' those out before calling.
            Dim firstLine As AdvertLine = sourceAdvert.Lines.First 'NB only ever 1 line
            info.Advert = sourceAdvert
            info.AdvertLine = firstLine
            info.Categories = sourceAdvert.MediaItem.GetAttributeNumbers(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category)

            Dim x = sourceAdvert.MediaItem.GetAttributeNumbers(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.CollisionsDetail)
            For Each attrNum In x
                Dim collitm = sourceAdvert.MediaItem.GetAttributeLevel(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.CollisionsDetail, attrNum)
                If collitm IsNot Nothing Then
                    ' Maps each collision attribute number to its attribute level read as a
                    ' collision type; Add throws if the same number appears twice.
                    info.Collisions.Add(attrNum, CType(collitm.Value, CollisionTypeEnum))
                End If
            Next

            Select Case firstLine.UseTailMediaItem
                Case True
                    info.IsTop = True
                    info.TailMediaItem = _MyriadDatabase.Media.ReadItem(firstLine.TailMediaId, _AttributesStationId, MediaItemAdditionalInfoEnum.None, True, False)
            End Select

            Select Case firstLine.PositionInBreak
                Case AdvertLine.PositionInBreakEnum.FirstInBreak
                    info.IsTop = True
                Case AdvertLine.PositionInBreakEnum.LastInBreak
                    info.IsTail = True
                Case AdvertLine.PositionInBreakEnum.Automatic
                    'NB The position in Break is chosen by the user but the automatic status must be identified 
                    'in then adverts holding this category. 
                    'We still don't do sensing.
            End Select

            Return info

        End Function

#Region "Collision Detection"

        ''' <summary>
        ''' Returns the attribute number of the first collision of the given type that any advert
        ''' already in the break shares, or 0 for none. Contains on the pair matches key and type:
        ''' {7: Hard} against a break advert holding {7: Hard} returns 7, but against {7: Soft} a
        ''' Hard check returns 0.
        ''' </summary>
        Private Function Advert_HasCollision(advertinfoex As AdvertInfo, [break] As AdvertSchedulerBreak, collisionType As CollisionTypeEnum) As Integer

            Dim result As Integer = 0

            For Each kvp In advertinfoex.Collisions
                If kvp.Value = collisionType Then
                    For Each ad In [break].AdvertInfos
                        If ad.Collisions.Contains(kvp) Then
                            result = kvp.Key
                            Return result
                        End If
                    Next
                End If
            Next

            Return result

        End Function

#End Region

        ''' <summary>
        ''' True when an advert with the same MediaId is already in the break.
        ''' </summary>
        Private Function Advert_HasAdvertCollision(advertinfoex As AdvertInfo, [break] As AdvertSchedulerBreak) As Boolean

            Dim result As Boolean = False

            If [break].AdvertInfos.Where(Function(ad) ad.Advert.MediaItem.MediaId = advertinfoex.Advert.MediaItem.MediaId).FirstOrDefault IsNot Nothing Then
                result = True
            End If

            Return result

        End Function

        ''' <summary>
        ''' Missing data anywhere is treated as no collision. Otherwise the result is true when any
        ''' advert in the break has the same advertiser ArtistId and at least one of the two lines
        ''' disallows contact collisions; when both lines allow it, they may share the break.
        ''' </summary>
        Private Function Advert_HasAdvertiserCollision(info As AdvertInfo, [break] As AdvertSchedulerBreak) As Boolean

            If info Is Nothing Then
                ___BRDebug.Append2(DebugMode.Verbose, "Exit:A_HAC: info is null")
                Return False
            End If

            If info.Advert Is Nothing Then
                ___BRDebug.Append2(DebugMode.Verbose, "Exit:A_HAC: info.Advert is null")
                Return False
            End If

            If [break] Is Nothing Then
                ___BRDebug.Append2(DebugMode.Verbose, "Exit:A_HAC: break is null")
                Return False
            End If

            For Each advertInfoEx In [break].AdvertInfos
                If advertInfoEx Is Nothing Then
                    ___BRDebug.Append2(DebugMode.Verbose, "Exit:A_HAC: break has null advertInfoEx")
                    Return False
                End If
                If advertInfoEx.Advert Is Nothing Then
                    ___BRDebug.Append2(DebugMode.Verbose, "Exit:A_HAC: break has null advertInfoEx.Advert")
                    Return False
                End If
            Next

            Dim result As Boolean = False

            ' Go through the breaks to see if this new advert has the same advertiser as any already in there
            ' Discount commercials where they have the same parent
            For Each advertInfoEx In [break].AdvertInfos

                If advertInfoEx.Advert.Advertiser?.AdvertiserInfo IsNot Nothing AndAlso
                        info.Advert.Advertiser?.AdvertiserInfo IsNot Nothing AndAlso
                        advertInfoEx.Advert.Advertiser.AdvertiserInfo.ArtistId = info.Advert.Advertiser.AdvertiserInfo.ArtistId AndAlso
                        (Not advertInfoEx.AdvertLine.AllowContactCollisions OrElse Not info.AdvertLine.AllowContactCollisions) Then

                    result = True

                    Exit For

                End If

            Next

            Return result

        End Function

        ''' <summary>
        ''' Counts the play against the break's hour, which FilterAdverts and the fill loop compare
        ''' with the required count; pass 3 is labelled forced in the diagnostic line.
        ''' </summary>
        Private Sub Advert_AddToBreak(ByRef advertinfoex As AdvertInfo, [break] As AdvertSchedulerBreak, passNumber As Integer)

            advertinfoex.NumberPlaysScheduled([break].LogHour) += 1
            [break].AdvertInfos.Add(advertinfoex)
            If Diagnostic Then AddToAppLog([break].LogHour, "", String.Format(My.Resources.DatabaseResources.AdvertAddedToBreakLogText, Localisation.My.Resources.GeneralResources.OkText, GetItemTitleForAppLog(advertinfoex), [break].BreakTime, IIf(passNumber = 3, " - " & Localisation.My.Resources.GeneralResources.ForcedTextUpper, "")))

        End Sub

        ''' <summary>
        ''' A break's own maximum wins over the station maximum, and with neither there is no limit.
        ''' Equal is allowed: max 3:00, current 2:30, adding 0:30 gives 3:00, which is not over.
        ''' </summary>
        Private Function Break_WouldExceedMaxDuration(ByVal [break] As AdvertSchedulerBreak, durationToAdd As TimeSpan) As Boolean
            Dim maxBreakDuration As TimeSpan
            If [break].MaxBreakDuration IsNot Nothing Then
                maxBreakDuration = [break].MaxBreakDuration.Value
            ElseIf _UseMaxBreakDuration Then
                maxBreakDuration = _StationSettings.Scheduling.MaxAdvertBreakDuration
            Else
                Return False
            End If
            Return (([break].BreakLength + durationToAdd) > maxBreakDuration)
        End Function

        ''' <summary>
        ''' Reserves room for tails. A top already in the break whose tail is absent counts as one
        ''' extra slot, and a new top needs two slots unless its tail is already present. E.g. with
        ''' a limit of 5 and three adverts including such a top, the count is 4: a plain advert
        ''' needs 1 (5, fits) while a new top with a tail needs 2 (6, full). A break exactly at the
        ''' limit is full.
        ''' </summary>
        Private Function Break_WouldExceedMaxAdverts(ByVal [break] As AdvertSchedulerBreak, adInfo As AdvertInfo) As Boolean
            Dim advertCount As Integer
            Dim maxAdvertsInBreak As Integer
            Dim reqExtra As Integer
            If [break].MaxAdvertsInBreak IsNot Nothing Then
                maxAdvertsInBreak = [break].MaxAdvertsInBreak.Value
            ElseIf _UseMaxAdsInBreak Then
                maxAdvertsInBreak = _StationSettings.Scheduling.MaxAdvertsInBreak
            Else
                Return False
            End If
            If ([break].AdvertInfos.Count = maxAdvertsInBreak) Then
                Return True
            End If
            If (adInfo.IsTop AndAlso adInfo.HasTailItem) Then
                If [break].AdvertInfos.Find(Function(ad) ad.Advert.MediaId = adInfo.TailMediaItem.MediaId) IsNot Nothing Then
                    reqExtra = 1
                Else
                    reqExtra = 2
                End If
            Else
                reqExtra = 1
            End If
            Dim top As AdvertInfo = [break].AdvertInfos.Find(Function(ad) ((ad.IsTop AndAlso ad.HasTailItem)))
            If (top IsNot Nothing) AndAlso ([break].AdvertInfos.Find(Function(ad) ((ad.Advert.MediaId = top.TailMediaItem.MediaId))) Is Nothing) Then
                advertCount += 1
            End If
            advertCount += [break].AdvertInfos.Count
            Return ((advertCount + reqExtra) > maxAdvertsInBreak)
        End Function

        ''' <summary>
        ''' Allows at most one top and one tail per break. A top may still join a break whose tail
        ''' is that top's own tail item, and a tail may join a break whose top names it as its tail.
        ''' On refusal, failId1 (and failId2 for a mismatched top's tail) identify the conflicting
        ''' media for the rejection record.
        ''' </summary>
        Private Function Break_ContainsTopOrTail(adInfo As AdvertInfo, [break] As AdvertSchedulerBreak, ByRef failId1 As Integer?, ByRef failId2 As Integer?) As Boolean

            Dim topAdvertInfoEx As AdvertInfo = [break].AdvertInfos.Find(Function(ad) ad.IsTop)
            Dim tailAdvertInfoEx As AdvertInfo = [break].AdvertInfos.Find(Function(ad) ad.IsTail)

            If topAdvertInfoEx Is Nothing AndAlso tailAdvertInfoEx Is Nothing Then Return False

            If adInfo.IsTop Then

                If topAdvertInfoEx IsNot Nothing Then 'existing top in Break
                    failId1 = topAdvertInfoEx.AdvertLine.MediaId
                    Return True
                Else

                    If tailAdvertInfoEx IsNot Nothing Then
                        If adInfo.HasTailItem Then
                            If tailAdvertInfoEx.Advert.MediaId = adInfo.TailMediaItem.MediaId Then
                                'continue
                            Else
                                failId1 = tailAdvertInfoEx.AdvertLine.MediaId
                                Return True
                            End If
                        End If
                    End If

                End If

            ElseIf adInfo.IsTail Then

                If tailAdvertInfoEx IsNot Nothing Then 'existing tail in Break
                    failId1 = tailAdvertInfoEx.AdvertLine.MediaId
                    Return True
                Else

                    If topAdvertInfoEx IsNot Nothing Then
                        If topAdvertInfoEx.HasTailItem Then

                            If Not topAdvertInfoEx.TailMediaItem.MediaId = adInfo.Advert.MediaId Then
                                failId1 = topAdvertInfoEx?.AdvertLine?.MediaId
                                failId2 = topAdvertInfoEx?.TailMediaItem?.MediaId
                                Return True
                            End If

                        End If
                    End If

                End If

            End If

            Return False

        End Function

        ''' <summary>
        ''' Moves the top to the front, then makes sure a top carrying a tail has one. An existing
        ''' advert with the tail's MediaId is marked as tail, or else a new entry is built from the
        ''' tail media item with its first artist as advertiser and appended, which already puts it
        ''' last. Any tail found is then moved to the end.
        ''' </summary>
        Private Sub Break_EnsureTopnTailPositions(ByRef [break] As AdvertSchedulerBreak)

            Dim top As AdvertInfo = [break].AdvertInfos.Find(Function(ad) ad.IsTop)
            Dim tail As AdvertInfo = [break].AdvertInfos.Find(Function(ad) ad.IsTail)

            If top IsNot Nothing Then
                'Ensure that top is in first position
                If Not Object.ReferenceEquals([break].AdvertInfos.First, top) Then
                    [break].AdvertInfos.Remove(top)
                    [break].AdvertInfos.Insert(0, top)
                End If

                Dim topTailInfoEx As AdvertInfo

                If tail Is Nothing AndAlso top.HasTailItem Then
                    topTailInfoEx = [break].AdvertInfos.Find(Function(ad) ad.Advert.MediaId = top.TailMediaItem.MediaId)
                    If topTailInfoEx Is Nothing Then
                        'add it now
                        Dim tailAdvert As New Advert With {.MediaItem = top.TailMediaItem, .MediaId = top.TailMediaItem.MediaId, .Advertiser = New Advertiser}
                        tailAdvert.Advertiser.AdvertiserInfo = top.TailMediaItem.Artists.FirstOrDefault
                        Dim info As New AdvertInfo With {.Advert = tailAdvert, .IsTail = True}
                        [break].AdvertInfos.Add(info)
                    Else
                        tail = topTailInfoEx
                        tail.IsTail = True
                    End If
                End If
            End If

            If tail IsNot Nothing Then
                'ensure that tail is in last position
                If Not Object.ReferenceEquals([break].AdvertInfos.Last, tail) Then
                    [break].AdvertInfos.Remove(tail)
                    [break].AdvertInfos.Add(tail)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Scores a pair with bit flags so each kind counts once: same media 8, same advertiser 4,
        ''' shared hard collision 2, shared soft collision 1. E.g. same advertiser plus a shared
        ''' soft collision gives 4 Or 1 = 5; the same advert twice, with an advertiser set, scores 8
        ''' + 4 = 12.
        ''' </summary>
        Private Function GetAdFriction(ad1 As AdvertInfo, ad2 As AdvertInfo) As Integer

            Const FRICTION_ADERROR = 1
            Const FRICTION_ADVERTISER = 4
            Const FRICTION_SONG = 8
            Const FRICTION_SONGERROR = 2

            Dim friction As Integer = 0


            If ad1.Advert.MediaId = ad2.Advert.MediaId Then
                'Do not allow same Song in the same break. (Song)
                friction = friction Or FRICTION_SONG
            End If

            If ad1.Advert.Advertiser?.AdvertiserInfo IsNot Nothing AndAlso
                ad2.Advert.Advertiser?.AdvertiserInfo IsNot Nothing AndAlso
                    ad1.Advert.Advertiser.AdvertiserInfo.ArtistId = ad2.Advert.Advertiser.AdvertiserInfo.ArtistId Then
                'Do not allow 2 adverts from the same advertiser in the same break. (Advertiser)
                friction = friction Or FRICTION_ADVERTISER
            End If

            If ad1.Collisions.Count > 0 AndAlso ad2.Collisions.Count > 0 Then
                'AdvertError hard collision
                For Each collision In ad1.Collisions.Where(Function(coll) coll.Value = CollisionTypeEnum.Hard)
                    If ad2.Collisions.Contains(collision) Then
                        friction = friction Or FRICTION_SONGERROR
                        Exit For
                    End If
                Next
            End If

            If ad1.Collisions.Count > 0 AndAlso ad2.Collisions.Count > 0 Then
                'AdvertError soft collision
                For Each collision In ad1.Collisions.Where(Function(coll) coll.Value = CollisionTypeEnum.Soft)
                    If ad2.Collisions.Contains(collision) Then
                        friction = friction Or FRICTION_ADERROR
                        Exit For
                    End If
                Next
            End If

            Return friction

        End Function

        ''' <summary>
        ''' For each insertion position p, sums each candidate's friction against the entries that
        ''' would sit either side, destAds(p - 1) and destAds(p). Positions start at 1 when a top
        ''' exists (else 0) and end at Count - 1 when a tail exists (else Count). Returns Nothing
        ''' when destAds is empty. E.g. a previous neighbour from the same advertiser (4) and a next
        ''' one sharing a hard collision (2) gives 6.
        ''' </summary>
        Private Function GetBreakFrictions(sourceAds As List(Of AdvertInfo), destAds As List(Of AdvertInfo), hasTop As Boolean, hasTail As Boolean) As Dictionary(Of Integer, List(Of FrictionInfo))

            If destAds.Count = 0 Then Return Nothing

            Dim firstPos As Integer = If(hasTop, 1, 0)
            Dim lastPos As Integer = If(hasTail, destAds.Count - 1, destAds.Count)

            Dim result As New Dictionary(Of Integer, List(Of FrictionInfo))

            For position = firstPos To lastPos

                'create frictionList for this position

                result.Add(position, New List(Of FrictionInfo))

                'get adjacent advert infos
                'NB we cannot go beyond the first position or go past the last position

                Dim prevAdvertInfo As AdvertInfo = Nothing
                Dim nextAdvertInfo As AdvertInfo = Nothing

                Dim prevPos As Integer = position - 1
                Dim nextPos As Integer = position

                If prevPos >= 0 Then prevAdvertInfo = destAds(prevPos)
                ' Position 0 has no previous neighbour and position Count has no next, so those
                ' slots are scored against one neighbour only.
                If nextPos >= 0 AndAlso nextPos <= destAds.Count - 1 Then nextAdvertInfo = destAds(nextPos)

                For Each srcAd In sourceAds

                    Dim friction As Integer = 0

                    If prevAdvertInfo IsNot Nothing Then
                        Dim f = GetAdFriction(srcAd, prevAdvertInfo)
                        friction += f
                    End If

                    If nextAdvertInfo IsNot Nothing Then
                        Dim f = GetAdFriction(srcAd, nextAdvertInfo)
                        friction += f
                    End If

                    ' One entry per candidate per position; Break_JiggleEx picks the lowest total
                    ' across all of them.
                    result(position).Add(New FrictionInfo With {.Friction = friction, .AdvertInfo = srcAd})

                Next

            Next

            Return result

        End Function

        ''' <summary>
        ''' Rebuilds the break order greedily, leaving breaks of fewer than three adverts as they
        ''' are. Top and tail seed the new list. The rest, sorted by FrictionWeighting, are placed
        ''' one at a time at whichever allowed slot and candidate scores the lowest friction. E.g.
        ''' with top and tail seeded, the only slot is 1, between them.
        ''' </summary>
        Private Sub Break_JiggleEx(ByRef [break] As AdvertSchedulerBreak)

            If [break].AdvertInfos.Count < 3 Then Return

            Dim top = [break].AdvertInfos.Find(Function(ad) ad.IsTop)
            Dim tail = [break].AdvertInfos.Find(Function(ad) ad.IsTail)

            'Now try and jiggle the body of adverts so that there's no friction.

            Dim unusedAdInfos As New List(Of AdvertInfo)([break].AdvertInfos.Count)
            Dim usedAdInfos As New List(Of AdvertInfo)([break].AdvertInfos.Count)

            If top IsNot Nothing Then usedAdInfos.Add(top)
            If tail IsNot Nothing Then usedAdInfos.Add(tail)

            unusedAdInfos.AddRange([break].AdvertInfos.Where(Function(ad) Not ad.IsTop AndAlso Not ad.IsTail))
            unusedAdInfos = unusedAdInfos.OrderBy(Function(ad) ad.FrictionWeighting).ToList

            Do While unusedAdInfos.Count > 0

                Dim frictions As Dictionary(Of Integer, List(Of FrictionInfo)) = Nothing
                ' Without a top or tail the used list starts empty and no frictions exist, so the
                ' first candidate is appended as-is to start the list.
                If usedAdInfos.Count > 0 Then frictions = GetBreakFrictions(unusedAdInfos, usedAdInfos, top IsNot Nothing, tail IsNot Nothing)

                If frictions Is Nothing OrElse frictions.Count = 0 Then

                    usedAdInfos.Add(unusedAdInfos(0))
                    unusedAdInfos.RemoveAt(0)

                Else
                    'now get the friction value with the smallest value
                    Dim minFrictionInfo As AdvertInfo = Nothing
                    Dim minFrictionPosition As Integer = 0
                    Dim smallestFriction As Integer = Integer.MaxValue
                    For Each kvp In frictions
                        For Each fi In kvp.Value
                            ' Strict less-than keeps the earliest position and candidate among
                            ' equal scores; positions enumerate in ascending order because they
                            ' were added that way.
                            If fi.Friction < smallestFriction Then
                                smallestFriction = fi.Friction
                                minFrictionInfo = fi.AdvertInfo
                                minFrictionPosition = kvp.Key
                            End If
                        Next
                    Next

                    If minFrictionInfo Is Nothing Then Debugger.Break()

                    usedAdInfos.Insert(minFrictionPosition, minFrictionInfo)
                    unusedAdInfos.Remove(minFrictionInfo)

                End If


            Loop

            ' Replaces the list object itself, so a reference to the old list keeps the old order.
            [break].AdvertInfos = usedAdInfos

        End Sub

        ''' <summary>
        ''' Older ordering pass: up to three passes over adjacent pairs. Pass 1 checks shared soft
        ''' collisions, passes 1 and 2 check shared hard collisions, and every pass checks same
        ''' advertiser and same media. A clashing advert is rotated to the end of the list and the
        ''' walk goes on.
        ''' </summary>
        <Obsolete("Use Break_JiggleEx instead")>
        Private Sub Break_Jiggle(ByRef [break] As AdvertSchedulerBreak)

            Dim jiggled As Boolean = False
            Dim currentPass As Integer = 1
            Dim jiggleTo As Integer = 2

            While currentPass <= 3 AndAlso Not jiggled

                jiggleTo = 1
                Dim count As Integer = 0

                While jiggleTo <= [break].AdvertInfos.Count - 1 AndAlso count <= [break].AdvertInfos.Count - 1

                    jiggled = True


                    If currentPass = 1 AndAlso [break].AdvertInfos(jiggleTo).Collisions.Count <> 0 AndAlso [break].AdvertInfos(jiggleTo - 1).Collisions.Count <> 0 Then
                        For Each kvp In [break].AdvertInfos(jiggleTo).Collisions.Where(Function(coll) coll.Value = CollisionTypeEnum.Soft)
                            If [break].AdvertInfos(jiggleTo - 1).Collisions.Contains(kvp) Then
                                jiggled = False
                                ' A soft clash skips the remaining checks for this pair.
                                GoTo SkipPass2
                            End If
                        Next
                    End If

SkipPass2:

                    If jiggled Then

                        If currentPass < 3 AndAlso [break].AdvertInfos(jiggleTo).Collisions.Count <> 0 AndAlso [break].AdvertInfos(jiggleTo - 1).Collisions.Count <> 0 Then
                            For Each kvp In [break].AdvertInfos(jiggleTo).Collisions.Where(Function(coll) coll.Value = CollisionTypeEnum.Hard)
                                If [break].AdvertInfos(jiggleTo - 1).Collisions.Contains(kvp) Then
                                    jiggled = False
                                    GoTo SkipPass3
                                End If
                            Next
                        End If

SkipPass3:

                        If jiggled Then
                            If [break].AdvertInfos(jiggleTo).Advert.Advertiser?.AdvertiserInfo IsNot Nothing AndAlso [break].AdvertInfos(jiggleTo - 1).Advert.Advertiser?.AdvertiserInfo IsNot Nothing Then
                                If [break].AdvertInfos(jiggleTo).Advert.Advertiser.AdvertiserInfo.ArtistId = [break].AdvertInfos(jiggleTo - 1).Advert.Advertiser.AdvertiserInfo.ArtistId Then
                                    jiggled = False
                                End If
                            End If
                            If [break].AdvertInfos(jiggleTo).Advert.MediaId = [break].AdvertInfos(jiggleTo - 1).Advert.MediaId Then
                                jiggled = False
                            End If
                        End If

                    End If

                    If jiggled = False Then
                        Dim temp As AdvertInfo = [break].AdvertInfos(jiggleTo)
                        ' The For loop reuses jiggleTo as its counter, so after shifting, jiggleTo
                        ' is left at Count - 1 and the walk resumes at the last position.
                        For jiggleTo = jiggleTo To [break].AdvertInfos.Count - 2
                            [break].AdvertInfos(jiggleTo) = [break].AdvertInfos(jiggleTo + 1)
                        Next
                        [break].AdvertInfos([break].AdvertInfos.Count - 1) = temp
                        If Diagnostic Then AddToAppLog([break].LogHour, "", String.Format(My.Resources.DatabaseResources.PassValueHasMovedValueText, currentPass, GetItemTitleForAppLog(temp)))
                        ' count bounds the rotations per pass to about the list length, so a pass
                        ' ends even if clashes remain.
                        count += 1
                    Else
                        jiggleTo += 1
                        If Diagnostic Then AddToAppLog([break].LogHour, "", String.Format(My.Resources.DatabaseResources.PassValueNoMovementText, currentPass))
                        count = jiggleTo
                    End If
                End While

                currentPass += 1
            End While


        End Sub

#End Region

#Region "Schedule Advert Methods"

        ''' <summary>
        ''' Turns each advert's weekly assignment for this weekday into per-hour required counts.
        ''' Plays already in locked breaks are taken off their range quota and recorded per hour.
        ''' Numeric hour entries set that hour's count directly. Each lettered range spreads its
        ''' remaining quota at random over its hours from the first unlocked hour onward.
        ''' </summary>
        Private Sub AdjustPlayCountsForDay(dayBreaks As Dictionary(Of Integer, List(Of AdvertSchedulerBreak)), adInfos As List(Of AdvertInfo), testDateTimeUtc As DateTime)

            'We aleady have a day of advert breaks. Now we need to take away any already scheduled adverts from this day.
            'If there are enough scheduled adverts to meet the day's quota then we don't need to add any more in 
            'This day can be ignored

            'We don't worry here about what weekday the testDate_localStart falls on. All we are doing is loading up the existing adverts for this day. 

            'NB Remember that only the assignment for the first week applies at the moment.

            Dim lockedDayBreaks As Dictionary(Of Integer, List(Of AdvertSchedulerBreak)) = dayBreaks.Where(Function(kvp) kvp.Key <= _Params.AdvertsLockedBeforeDateTimeUtc.ToLocalTime.Hour).ToDictionary(Function(k) k.Key, Function(v) v.Value)

            ' Locked hours are chosen by hour number alone, keys up to the local lock hour; only
            ' adverts whose line has week assignment settings get counts.
            For Each adinfo In adInfos.Where(Function(ad) ad.AdvertLine?.Settings?.WeekAssignment?.HasSettings = True)

                Dim dayAssignment As AdvertLineDayAssignment = adinfo.AdvertLine.Settings.WeekAssignment(testDateTimeUtc.ToLocalTime.DayOfWeek)
                ' Indexes 0 to 5 hold the day's A to F quotas and are reduced below, never under
                ' 0.
                Dim rangeRequiredPlays As Integer?() = {dayAssignment.ARangeRequiredPlays, dayAssignment.BRangeRequiredPlays, dayAssignment.CRangeRequiredPlays, dayAssignment.DRangeRequiredPlays, dayAssignment.ERangeRequiredPlays, dayAssignment.FRangeRequiredPlays}

                For Each kvp In lockedDayBreaks

                    For Each brk In kvp.Value

                        Dim ads As List(Of AdvertInfo) = brk.AdvertInfos.Where(Function(ad1) ad1.Advert.MediaId = adinfo.Advert.MediaId).ToList

                        For Each ad In ads

                            ' The hour's RequiredPlays text holds either a range letter or a
                            ' number; a locked play in a lettered hour uses up one of that range's
                            ' quota. E.g. quota A = 3 with one locked play in an A hour leaves 2.
                            Select Case dayAssignment.Hours(kvp.Key).RequiredPlays
                                Case "A" : rangeRequiredPlays(0) = Max(rangeRequiredPlays(0).Value - 1, 0)
                                Case "B" : rangeRequiredPlays(1) = Max(rangeRequiredPlays(1).Value - 1, 0)
                                Case "C" : rangeRequiredPlays(2) = Max(rangeRequiredPlays(2).Value - 1, 0)
                                Case "D" : rangeRequiredPlays(3) = Max(rangeRequiredPlays(3).Value - 1, 0)
                                Case "E" : rangeRequiredPlays(4) = Max(rangeRequiredPlays(4).Value - 1, 0)
                                Case "F" : rangeRequiredPlays(5) = Max(rangeRequiredPlays(5).Value - 1, 0)
                            End Select

                            adinfo.AlreadyScheduledInfo(kvp.Key) += 1

                        Next

                    Next

                Next

                Dim firstHour As Integer
                ' On the lock date, hours up to and including the lock hour are already fixed, so
                ' distribution starts at the next hour.
                If testDateTimeUtc.ToLocalTime.Date = _Params.AdvertsLockedBeforeDateTimeUtc.ToLocalTime.Date Then
                    firstHour = _Params.AdvertsLockedBeforeDateTimeUtc.ToLocalTime.Hour + 1
                Else
                    firstHour = 0
                End If

                For range = RangeEnum.A To RangeEnum.F

                    'Here we need to check for all hours in the requested range.
                    Dim rangeHours = New List(Of Integer)
                    For rangeHourFill = firstHour To 23
                        ' EnumDescription of the range gives its letter for this comparison.
                        If dayAssignment(rangeHourFill).RequiredPlays = EnumDescription(range) Then
                            rangeHours.Add(rangeHourFill)
                        ElseIf IsNumeric(dayAssignment(rangeHourFill).RequiredPlays) Then
                            'Now set any single hour in the scheduling range to the specified amount.
                            Dim count = adinfo.RequiredPlayCountInfo(rangeHourFill)
                            ' Val reads the leading number of the text, e.g. "2" sets that hour to
                            ' 2 with no range; this runs in each of the six range passes with the
                            ' same result.
                            count.Count = CInt(Val(dayAssignment(rangeHourFill).RequiredPlays))
                            count.Range = RangeEnum.None
                            adinfo.RequiredPlayCountInfo(rangeHourFill) = count
                        End If
                    Next

                    If rangeHours.Any Then
                        'Now calculate the current day's required plays, adjusting for days already fully scheduled
                        Dim singleHourStuffCount As Object = rangeRequiredPlays(range - 1)
                        ' rangeRequiredPlays holds A to F in order, and range counts from 1.
                        Dim tmp As New Dictionary(Of Integer, Integer)
                        ' The seed mixes the date, the first line's reference, the quota and the
                        ' range number, taken Mod 999999999 so CInt stays in range; without a
                        ' positive reference the seed is the rounded OA date. The same inputs
                        ' always give the same spread.
                        Dim fakeDate As Double = testDateTimeUtc.ToOADate()
                        'NB Amend line below to ensure non zero reference only scrambles the rand seed i.e. in units of ~1e6
                        If adinfo.Advert.Lines.First.Reference > 0 Then
                            fakeDate = CDbl(fakeDate * adinfo.Advert.Lines.First.Reference * singleHourStuffCount * range Mod 999999999)
                        End If
                        Dim rnd As New Random(CInt(fakeDate))
                        'NB count has been deliberately made an Object so that we can filling all the Breaks here in this loop without adjusting 
                        'The count works through the Breaks until it has used them all, i.e. until the count goes <= 0
                        Do Until singleHourStuffCount <= 0
                            ' Each inner round draws hours without replacement, so an hour gets at
                            ' most one play per round; outer rounds repeat until the quota is
                            ' used. E.g. quota 5 over hours 9, 10 and 11 gives one each, then two
                            ' more to two random hours, such as 2, 1, 2.
                            With New List(Of Integer)(rangeHours.Select(Function(i) i))
                                Do Until singleHourStuffCount <= 0 OrElse Not .Any
                                    Dim rangeHour = rnd.Next(0, .Count)
                                    'Add a zero count entry first
                                    If Not tmp.ContainsKey(.Item(rangeHour)) Then tmp.Add(.Item(rangeHour), 0)
                                    tmp(.Item(rangeHour)) += 1
                                    'Remove the index from available hourResults
                                    .RemoveAt(rangeHour)
                                    'Reduce the amount by 1 
                                    singleHourStuffCount -= 1
                                Loop
                            End With

                        Loop
                        'Initially write out the scheduled hours per range. Then every 7 days we'll calculate the remainder in time for each range day
                        For Each kvp1 In tmp.OrderBy(Function(k) k.Key)
                            Dim count = adinfo.RequiredPlayCountInfo(kvp1.Key)
                            ' The hour's count is the drawn plays minus plays already locked in
                            ' that hour, never below 0, tagged with the range.
                            count.Count = Max(kvp1.Value - adinfo.AlreadyScheduledInfo(kvp1.Key), 0)
                            count.Range = range
                            adinfo.RequiredPlayCountInfo(kvp1.Key) = count
                        Next
                    End If
                Next

            Next

        End Sub

        ''' <summary>   List of valid adverts.
        '''             In the following stages, The items under "special_day" in Big_Ben come first    </summary>
        ''' <param name="stage"></param>
        ''' <param name="dateUtc"></param>
        ''' <param name="adverts"></param>
        ''' <returns>   . </returns>
        Private Function FilterAdverts(stage As ScheduleStageEnum, dateUtc As DateTime, adverts As List(Of AdvertInfo)) As List(Of AdvertInfo)

            ' DirectCount and Force stages finish with a quota filter, while range stages keep
            ' their order and skip it; preferOrdering records which applies.
            Dim preferOrdering As Boolean

            Dim result As New List(Of AdvertInfo)

            'List of only those adverts with a first valid line
            Dim validAdverts As List(Of AdvertInfo) = adverts.Where(Function(ad) ad.Advert.FirstValidAdvertLine(dateUtc, _AdvertLinesStationId) IsNot Nothing).ToList

            ' Weekday and hour are local and index the advert line's week assignment.
            Dim weekDay = dateUtc.ToLocalTime.DayOfWeek
            Dim hour As Integer = dateUtc.ToLocalTime.Hour

            Select Case stage

                Case ScheduleStageEnum.DirectCountHard, ScheduleStageEnum.DirectCountSoft

                    preferOrdering = False

                    'NB DO NOT force the requirement to have a duration when it comes to picking TopnTail
                    Dim AAs = validAdverts.Where(Function(a) IsNumeric(a.AdvertLine.Settings.WeekAssignment(weekDay).Hours(hour).RequiredPlays)).OrderBy(Function(a) a.BreakSortOrdering).ThenByDescending(Function(a) a.Duration + a.TailDuration).ToList

                    ' Walking backwards lets tops and tails be removed from AAs during the walk;
                    ' they enter the result first, in reverse of their sorted order.
                    For n = AAs.Count - 1 To 0 Step -1
                        Dim ad = AAs(n)
                        If (ad.IsTop OrElse ad.IsTail) Then
                            result.Add(ad)
                            AAs.Remove(ad)
                        End If
                    Next

                    ' Ranks the rest by how many collisions of this stage's type each has, most
                    ' first, but only when both sides have collisions; otherwise the pair compares
                    ' equal.
                    Dim ct As CollisionTypeEnum = If(stage = ScheduleStageEnum.DirectCountSoft, CollisionTypeEnum.Soft, CollisionTypeEnum.Hard)
                    AAs.Sort(Function(a, b)

                                 'calculate number of collisions of a
                                 'calculate number of collisions of b
                                 Dim friction As Integer = 0
                                 If a.Collisions.Count <> 0 AndAlso b.Collisions.Count <> 0 Then
                                     'Compare number of collisions
                                     Dim acount As Integer = a.Collisions.Where(Function(c) c.Value = ct).Count
                                     Dim bcount As Integer = b.Collisions.Where(Function(c) c.Value = ct).Count
                                     friction = acount.CompareTo(bcount)
                                     If friction > 0 Then
                                         friction = -friction
                                     ElseIf friction < 0 Then
                                         friction = Math.Abs(friction)
                                     End If
                                 End If
                                 Return friction
                             End Function)

                    result.AddRange(AAs)

                Case ScheduleStageEnum.Force

                    preferOrdering = False

                    ' Force takes adverts with a numeric hour entry in sort order, then every
                    ' valid advert with no collisions or any soft collision, and, with
                    ' full-schedule forcing, those with any hard collision too; Distinct below
                    ' keeps first occurrences.
                    Dim AAs = validAdverts.Where(Function(a) IsNumeric(a.AdvertLine.Settings.WeekAssignment(weekDay).Hours(hour).RequiredPlays)).OrderBy(Function(a) a.BreakSortOrdering).ThenByDescending(Function(a) a.Duration + a.TailDuration)

                    result.AddRange(AAs)

                    For Each info In validAdverts

                        If info.Collisions.Count = 0 OrElse
                                            HasItems(info.Collisions.Values.Where(Function(c) c = CollisionTypeEnum.Soft)) Then
                            result.Add(info)
                        End If

                    Next

                    'Get the remaining Hard Collisions
                    If _StationSettings.Scheduling.AdvertsForceFullSchedule Then
                        For Each info In validAdverts
                            If info.Collisions.Count = 0 OrElse
                                                HasItems(info.Collisions.Values.Where(Function(c) c = CollisionTypeEnum.Hard)) Then
                                result.Add(info)
                            End If
                        Next
                    End If

                Case ScheduleStageEnum.RangeA, ScheduleStageEnum.RangeB, ScheduleStageEnum.RangeC, ScheduleStageEnum.RangeD, ScheduleStageEnum.RangeE, ScheduleStageEnum.RangeF
                    ' Range stages read all adverts, not just valid ones, adding each once per
                    ' hour whose entry matches the stage letter; Distinct reduces that to one
                    ' entry.
                    For Each ad In adverts
                        Dim dayAssignment = ad.AdvertLine.Settings.WeekAssignment(weekDay)
                        For Each hourAssignment In dayAssignment.Hours
                            If hourAssignment.RequiredPlays = EnumDescription(stage) Then
                                result.Add(ad)
                                'NB No tidying needed here (Each has all hours for given day)
                                'Furthermore, there should be no top and tail so no need to put the Collision filter sort in here.
                            End If
                        Next
                    Next
                    'So NEVER change this.
                    preferOrdering = True

            End Select

            ' Distinct keeps first occurrences, so earlier positions in the list decide priority.
            result = result.Distinct.ToList

            ' Keeps adverts still owed plays in this hour and ranks the largest shortfall first;
            ' OrderByDescending is stable, so ties keep their earlier order. E.g. required 3 with
            ' 1 scheduled (owed 2) ranks before required 1 with 0 scheduled.
            If Not preferOrdering Then

                'means one lot per Break with the minimum advert break duration
                'The order here will be radomly selected but prioritising greatest requirement
                result = result.Where(Function(ad) ad.RequiredPlayCountInfo(hour).Count > 0 AndAlso (ad.NumberPlaysScheduled(hour) = 0 OrElse ad.NumberPlaysScheduled(hour) < ad.RequiredPlayCountInfo(hour).Count)).OrderByDescending(Function(ad) ad.RequiredPlayCountInfo(hour).Count - ad.NumberPlaysScheduled(hour)).ToList

            End If

            Return result

        End Function

        ''' <summary>
        ''' Applies the placement rules in a fixed order and returns the first failure: date window,
        ''' advert count, duration, category, repeat advert, advertiser, top and tail, hard
        ''' collision unless forcing, then soft collision in the direct-count stages. The advert is
        ''' added only when none fails, so a FailReason of Nothing means it was placed.
        ''' </summary>
        Private Function TryStuffAdvert(adInfo As AdvertInfo, [break] As AdvertSchedulerBreak, stage As ScheduleStageEnum, isForcing As Boolean, pass As Integer) As AdvertFailInfo
            ' First check that the start end date is OK for this advert

            ' Start trying to add the advert to the break
            ' Start with the top if there is one
            Dim hr As Integer = [break].LogHour
            Dim result As New AdvertFailInfo

            'STAGE ONE - REJECT ADVERT IF IT SHOULD NOT BE IN THE CURRENT DAY IN THE SCHEDULE.
            ' STARTDATE, ENDDATE
            ' STARTDATEUTC, ENDDATEUTC
            If adInfo.Advert.MediaItem.StartDateTime IsNot Nothing AndAlso adInfo.Advert.MediaItem.StartDateTime.Value.ToUniversalTime > [break].BreakReferenceDateUtc OrElse
                (adInfo.Advert.MediaItem.EndDateTime IsNot Nothing AndAlso adInfo.Advert.MediaItem.EndDateTime.Value.ToUniversalTime < [break].BreakReferenceDateUtc) OrElse
                (adInfo.AdvertLine.StartDateUtc > [break].BreakReferenceDateUtc) OrElse
                (adInfo.AdvertLine.EndDateUtc < [break].BreakReferenceDateUtc) Then
                result.FailReason = RuleBase.RuleNumberEnum.StartEndDateRestriction
                Return result
            End If

            ' Check whether the Break already has the maximum number of adverts in it - if it has then don't bother adding any more
            If Break_WouldExceedMaxAdverts([break], adInfo) Then
                result.FailReason = RuleBase.RuleNumberEnum.AdvertBreakFullMaxCount
                Return result
            End If
            ' A top is measured together with its tail, so the pair must fit as a unit.
            If Break_WouldExceedMaxDuration([break], If(adInfo.IsTop, adInfo.Duration + adInfo.TailDuration, adInfo.Duration)) Then
                result.FailReason = RuleBase.RuleNumberEnum.AdvertBreakFullMaxDuration
                Return result
            End If

            ' Not in the right category and we are told not to add it
            If [break].BreakCategory > 0 AndAlso Advert_WrongCategory(adInfo, [break]) Then
                result.FailReason = RuleBase.RuleNumberEnum.AdvertWrongCategory
                Return result
            End If

            ' Break already has this advert in it and we are told not to allow it to be in more than once
            If adInfo.AdvertLine.AllowAdvertCollisions = False AndAlso Advert_HasAdvertCollision(adInfo, [break]) Then
                result.FailReason = RuleBase.RuleNumberEnum.AdvertAlreadyInBreak
                Return result
            End If

            ' Another advert from same advertiser already in the Break and we are told not to allow it to be in more than once
            If Advert_HasAdvertiserCollision(adInfo, [break]) Then
                result.FailReason = RuleBase.RuleNumberEnum.AdvertAdvertiserAlreadyInBreak
                Return result
            End If

            If adInfo.IsTop OrElse adInfo.IsTail Then
                ' Passing the result properties ByRef makes VB copy the conflicting media ids back
                ' into them for the rejection record.
                If Break_ContainsTopOrTail(adInfo, [break], result.RelatedId1, result.RelatedId2) Then
                    result.FailReason = RuleBase.RuleNumberEnum.AdvertBreakAlreadyHasTopOrTail
                    Return result
                End If
            End If

            ' Holds the attribute number from Advert_HasCollision, which becomes RelatedId1 on a
            ' collision failure.
            Dim collisionsMediaId As Integer = 0

            If Not isForcing Then

                collisionsMediaId = Advert_HasCollision(adInfo, [break], CollisionTypeEnum.Hard)

                If collisionsMediaId > 0 Then
                    result.FailReason = RuleBase.RuleNumberEnum.AdvertHardCollision
                    result.RelatedId1 = collisionsMediaId
                    Return result
                End If
            End If

            ' Soft collisions block only the two direct-count stages; Force and range stages
            ' accept them.
            If Not {ScheduleStageEnum.Force, ScheduleStageEnum.RangeA, ScheduleStageEnum.RangeB, ScheduleStageEnum.RangeC, ScheduleStageEnum.RangeD, ScheduleStageEnum.RangeE, ScheduleStageEnum.RangeF}.Contains(stage) Then

                collisionsMediaId = Advert_HasCollision(adInfo, [break], CollisionTypeEnum.Soft)

                If collisionsMediaId > 0 Then
                    result.FailReason = RuleBase.RuleNumberEnum.AdvertSoftCollision
                    result.RelatedId1 = collisionsMediaId
                End If
            End If

            If result.FailReason Is Nothing Then
                Advert_AddToBreak(adInfo, [break], pass)
            End If

            Return result

        End Function

#Region "Log Write"

        ''' <summary>
        ''' Writes one text file per day from the day's breaks, to the first path the station's
        ''' advert log settings give for that date. Breaks in each hour are sorted in place by time,
        ''' each advert becomes one line and each break ends with a blank line. Nothing is written
        ''' when no path is configured or no lines result, and write errors go to bucket 999 instead
        ''' of being thrown.
        ''' </summary>
        Private Sub WritePrimaryAdvertLogFile(breakTimeLocal As DateTime, dayAdvertBreaks As Dictionary(Of Integer, List(Of AdvertSchedulerBreak)))

            SetCurrentProgress(My.Resources.DatabaseResources.WritingLogFileText, 80, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)

            'Write out the changed 'Big_Ben' file - we assume here that the ADVERT_LOG_PATH is also used for the Scheduled Log.
            Dim filePaths As List(Of String) = _StationSettings.AdvertLogs.GetLogFilenames(breakTimeLocal, False)

            If filePaths Is Nothing OrElse filePaths.Count = 0 Then Exit Sub

            Dim filePath = filePaths.First

            'Create the log file for advert Breaks (new format)
            Dim res As New StringBuilder
            Dim cartStr As New StringBuilder

            'First sort the Breaks into order from the top of the day
            For Each kvp In dayAdvertBreaks
                ' Sorting changes the order of the day's lists themselves, not of a copy.
                kvp.Value.Sort(Function(a, b) TimeSpan.Compare(a.BreakTime, b.BreakTime))
            Next

            ' Now look at all the Breaks and see if any need creating for this log
            For Each kvp In dayAdvertBreaks

                For Each [break] In kvp.Value

                    ' cartNum counts from 1 within each break and becomes the four-digit suffix of
                    ' the line's reference, e.g. the third advert ends in -0003.
                    For cartNum = 1 To [break].AdvertInfos.Count

                        cartStr.Clear()

                        Dim advertInfoEx As AdvertInfo = [break].AdvertInfos(cartNum - 1)
                        Dim breakHour As DateTime = breakTimeLocal.Date.Add([break].BreakTime)
                        If _StationSettings.AdvertLogs.UseUTCForFilenames Then
                            ' With UTC filenames enabled, the line's time and reference use the
                            ' UTC break time instead of local.
                            breakHour = breakHour.ToUniversalTime
                        End If

                        ' The reference combines media id, break date and the unpadded hour, e.g.
                        ' hour 9 gives T9:00:00. The duration is extro start minus media start,
                        ' and the media field holds the external reference when the settings ask
                        ' for it.
                        Dim s As String = ScheduledLogFile.Adverts.CreateAutoFormatLogFileLine(breakHour, "", If(_StationSettings.AdvertLogs.MediaFieldIsExternalReference, advertInfoEx.Advert.MediaItem.ExternalReference, ToInvariantString(advertInfoEx.Advert.MediaId)),
                                                  advertInfoEx.Advert.MediaItem.ItemTitle, $"M6M{ToInvariantString(advertInfoEx.Advert.MediaId)}:{breakHour.ToString("yyyy-MM-dd")}T{breakHour.Hour}:00:00-{cartNum:D4}",
                                                  advertInfoEx.Advert.MediaItem.Extro.Start - advertInfoEx.Advert.MediaItem.MediaLength.Start, "", 0, "log")
                        cartStr.Append(s)

                        'Now add in any Reader and Program notes and if the reader note is marked 'Advert Abort' then allow Advert to NOT Play.
                        Dim readerNote = advertInfoEx.Advert.MediaItem.Notes.Where(Function(n) CType(n, ItemNote).NoteType = NoteType.NotesTypeEnum.Reader AndAlso n.IsValidNow).FirstOrDefault
                        ' A current reader note is appended after padding the line to column 99,
                        ' separated by '|' and URL-encoded so it stays on one line.
                        If Not String.IsNullOrWhiteSpace(CType(readerNote, ItemNote)?.Notes) Then
                            'Ensure Note lines up in column. Available space = 99
                            If cartStr.Length < 99 Then cartStr.Append(" "c, 99 - cartStr.Length)
                            cartStr.Append($"|{LegacyMyriad4.MyriadAdvertManager4.URLEncode(CType(readerNote, ItemNote).Notes, False, False)}")
                        End If

                        cartStr.Append(Environment.NewLine)
                        res.Append(cartStr.ToString)

                    Next

                    res.AppendLine()

                Next

            Next

            Dim s1 As String = res.ToString

            If Not String.IsNullOrWhiteSpace(s1) Then

                If Diagnostic Then
                    AddToAppLog(999, "", LOG_SEP_1)
                    AddToAppLog(999, "", String.Format(My.Resources.DatabaseResources.WritingLogFileValueText, filePath))
                End If

                ' A failure to create the folder is ignored here; the write below then fails and
                ' is logged.
                If Not Directory.Exists(Path.GetDirectoryName(filePath)) Then
                    Try
                        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
                    Catch ex As Exception
                        'do nothing - will be handled below
                    End Try
                End If

                Try
                    File.WriteAllText(filePath, s1)
                Catch ex As Exception
                    AddToAppLog(999, "", String.Format(My.Resources.DatabaseResources.ErrorWritingAdvertLogFileValueErrorText, filePath, ex.Message))
                End Try

            End If

            SetCurrentProgress(My.Resources.DatabaseResources.WritingLogFilesText, 100, GaldeLio.Common6.ProgressItem.SuccessEnum.Success)

        End Sub

#End Region

#Region "Schedule Advert By Day Async Version"


        ''' <summary>
        ''' Pairs a candidate with its summed friction at one insertion position.
        ''' </summary>
        <DebuggerDisplay("Fr: {Friction} {AdvertInfo}")>
        Private Class FrictionInfo
            Public Property Friction As Integer
            Public Property AdvertInfo As AdvertInfo
        End Class

        ''' <summary>
        ''' Builds breaks for an hour that has no break entries in the log, from the clock assigned
        ''' to that local hour. Each advert-break item becomes a break whose time is the hour plus
        ''' the item's offset, e.g. hour 14:00 with an item at 00:20 gives 14:20, while its
        ''' reference stays the hour start. A missing set, assignment or clock yields an empty list.
        ''' </summary>
        Private Async Function GetBreaksFromClockAsync(currentHourUtc As DateTime) As Task(Of List(Of AdvertSchedulerBreak))

            Dim result As New List(Of AdvertSchedulerBreak)

            'Find the applicable clock
            Dim daySet As ClockAssignmentSet = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(0, _Params.StationId, True)
            If daySet IsNot Nothing Then

                Dim dayHour As ClockAssignmentItem = daySet.GetHourAssignment(currentHourUtc.ToLocalTime, _SchedulerPlusMode)

                If dayHour IsNot Nothing Then

                    Dim clockInfo As Clock = Await _MyriadDatabase.ScheduleStorage.ReadClockAsync(dayHour.ClockInfo.ClockReference, Nothing, _AttributesStationId, True, True)

                    If clockInfo IsNot Nothing Then

                        For Each itm As LogItem In clockInfo.ClockItems

                            If itm.ItemType = MyriadCore6.MyriadItemTypes.BreakAdvert Then

                                Dim b As New AdvertSchedulerBreak() With {
                                        .BreakReferenceDateUtc = currentHourUtc
                                        }
                                With b
                                    ' The item's time of day is treated as an offset into the hour
                                    ' and rounded down to whole seconds.
                                    .BreakTime = (currentHourUtc.ToLocalTime + RoundDownToSecond(itm.ReferenceDateTimeUtc.ToLocalTime.TimeOfDay)).TimeOfDay
                                    .LogHour = currentHourUtc.ToLocalTime.Hour
                                    .BreakCategory = Max(CInt(itm.Information(2)), 0)
                                    If itm.Settings > "" Then
                                        Try
                                            Dim settingsInfo = JsonConvert.DeserializeObject(Of AdvertBreakSettings)(itm.Settings)
                                            .MaxBreakDuration = settingsInfo.MaxBreakDuration
                                            .MaxAdvertsInBreak = settingsInfo.MaxAdvertsInBreak
                                        Catch

                                        End Try

                                    End If
                                End With
                                result.Add(b)
                            End If

                        Next

                    End If
                End If
            End If

            Return result
        End Function


        ''' <summary>
        ''' Fills one local day's unlocked breaks. Hourly stages place adverts by their per-hour
        ''' counts, then range stages spread lettered quotas over their hours, totals are logged per
        ''' hour, and each unlocked break gets its top and tail fixed and is reordered. Returns
        ''' False when there are no breaks, no schedulable adverts or on cancellation, else True.
        ''' </summary>
        Private Async Function FillDayAdvertBreaksExAsync(dayLocal As DateTime, dayAdvertBreaks As Dictionary(Of Integer, List(Of AdvertSchedulerBreak)), ct As CancellationToken) As Task(Of Boolean)

            ' Awaiting a completed task keeps the method asynchronous although nothing else is
            ' awaited.
            Await Task.CompletedTask

            'NB dayAdvertBreaks may already have advert Breaks in it.
            'If so then no new break may be added.
            'this means that the time of the next break might actually be in the past. 

            'First look for adverts that MUST go into the schedule, based on the quotas for the day as set up in 1st pass.
            'NB All break times must be UTC

            'Then look for random adverts for single hours
            'Then look for random adverts in a range

            If Not HasItems(dayAdvertBreaks) Then
                AddToAppLog(-1, "", String.Format(My.Resources.DatabaseResources.NoAdvertBreaksFoundForValueText, dayLocal.ToShortDateString))
                Return False
            Else
                SetCurrentProgress(String.Format(My.Resources.DatabaseResources.SchedulingAdvertsColonValueText, dayLocal.ToShortDateString), 0, GaldeLio.Common6.ProgressItem.SuccessEnum.InProgress)
                If Diagnostic Then
                    AddToAppLog(-1, "", LOG_SEP_1)
                    AddToAppLog(-1, "", String.Format(My.Resources.DatabaseResources.FoundValueBreaksForValueText, dayAdvertBreaks.Count, dayLocal.ToShortDateString))
                End If

            End If

            ' Candidates need at least one positive category attribute and at least one line;
            ' CreateAdvertInfo depends on the line.
            Dim advertsToSchedule As List(Of Advert) = _AllAdverts.Where(Function(ad) ad.MediaItem.GetAttributeNumbers(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category).Where(Function(c) c > 0).Count > 0).ToList

            If Not HasItems(advertsToSchedule) Then
                AddToAppLog(-1, "", My.Resources.DatabaseResources.CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatAreNotInHeldCategoryText)
                Return False
            Else
                advertsToSchedule = advertsToSchedule.Where(Function(ad) ad.Lines.FirstOrDefault IsNot Nothing).ToList
                If Not HasItems(advertsToSchedule) Then
                    AddToAppLog(-1, "", My.Resources.DatabaseResources.CannotScheduleAdvertsAsNoAdvertsCouldBeFoundThatCanBeScheduledForThisTimeText)
                    Return False
                End If
            End If


            'NB NB NB - Unless we build in the and daterange/clusterdays business into the absolute days schedule, it's unlikely that adverts will be picked for the scheduled week

            advertsToSchedule = CType(ModGeneral.RandomizeList(advertsToSchedule), List(Of Advert))


            Dim randomAdInfos As New List(Of AdvertInfo)
            randomAdInfos.AddRange(advertsToSchedule.Select(Function(ad) CreateAdvertInfo(ad)))

            ' Must run before FilterAdverts, which reads the RequiredPlayCountInfo filled here.
            AdjustPlayCountsForDay(dayAdvertBreaks, randomAdInfos, dayLocal.ToUniversalTime)


            Dim breakTimeUtc As DateTime

            ' Keys were added in hour order by the caller, so First and Last bound the hours; gaps
            ' are skipped by the ContainsKey test.
            Dim firstHour = dayAdvertBreaks.Keys.First
            Dim lastHour = dayAdvertBreaks.Keys.Last

            For hour As Integer = firstHour To lastHour

                If Not HasItems(advertsToSchedule) Then
                    AddToAppLog(-1, "", Localisation.My.Resources.GeneralResources.CancelledText)
                    Return False
                End If

                ' E.g. hours 6 to 9 at hour 8 gives 2 * 100 / 4 = 50.
                Dim percentage = (hour - firstHour) * 100 / (1 + lastHour - firstHour)
                SetCurrentProgress(String.Format(My.Resources.DatabaseResources.SchedulingForValueAndHourText, dayLocal.ToShortDateString, hour.ToString("00")), percentage, Nothing)

                If dayAdvertBreaks.ContainsKey(hour) Then

                    ' Locked breaks keep their logged adverts and receive nothing new.
                    Dim [breaks] As List(Of AdvertSchedulerBreak) = dayAdvertBreaks(hour).Where(Function(b) Not b.IsLocked).ToList

                    If Not HasItems([breaks]) Then
                        Continue For
                    End If

                    [breaks] = ModGeneral.RandomizeList([breaks]).ToList

                    breakTimeUtc = dayLocal.Date.AddHours(hour).ToUniversalTime

                    AddToAppLog(hour, "", LOG_SEP_2)
                    AddToAppLog(hour, "", String.Format(My.Resources.DatabaseResources.ValueSchedulingBreaksText, ToShortDateTimeString(breakTimeUtc.ToLocalTime)))
                    AddToAppLog(hour, "", LOG_SEP_2)

                    ' Stages 0 to 2 in order: hard and soft direct counts, then Force.
                    For stageNumber = ScheduleStageEnum.DirectCountHard To ScheduleStageEnum.Force

                        ' Only Force with full scheduling lets an advert take several plays per
                        ' hour and ignore hard collisions.
                        Dim isDoingForceAdverts As Boolean = (stageNumber = ScheduleStageEnum.Force AndAlso _StationSettings.Scheduling.AdvertsForceFullSchedule)

                        AddToAppLog(hour, "", LOG_SEP_1)
                        AddToAppLog(hour, "", String.Format(My.Resources.DatabaseResources.ValueSchedulingBreaksStageValueText, ToShortDateTimeString(breakTimeUtc.ToLocalTime), stageNumber))
                        AddToAppLog(hour, "", LOG_SEP_1)

                        'Changes were made here for the join from midnight. the DayAdvertBreaks log log now records the appropriate
                        'number of adverts. Each day's log has been adjusted for the hours scheduled for the end of the previous day so that thr collision check works
                        'for adverts straddling midnight.

                        Dim filteredList As List(Of AdvertInfo) = FilterAdverts(stageNumber, breakTimeUtc, randomAdInfos)

                        If Not HasItems(filteredList) Then
                            AddToAppLog(hour, "", String.Format(My.Resources.DatabaseResources.InfoThereAreNoAdvertsThatCanBeScheduledIntoValueForStageValueText, ToShortDateTimeString(breakTimeUtc.ToLocalTime), stageNumber))
                            Continue For
                        End If

                        For Each advertInfoEx In filteredList
                            AddToAppLog(hour, "", String.Format(My.Resources.DatabaseResources.PlaysChosenValuePlaysText, GetItemTitleForAppLog(advertInfoEx), advertInfoEx.RequiredPlayCountInfo(breakTimeUtc.ToLocalTime.Hour).Count))
                        Next

                        ' Walks the filtered list from the end, so the lowest-ranked candidate is
                        ' tried first.
                        For advertInfoIndex = filteredList.Count - 1 To 0 Step -1

                            Dim advertinfoex As AdvertInfo = filteredList(advertInfoIndex)

                            Dim requestedPlays As Integer = 1

                            'NB the forced requested plays of 1 here is only used to loop once for each
                            'Break available to the filtered advert List. See Do Loop below.

                            'if we are told to force the adverts to play to the max per day
                            'then we modify the requestedPlays to extaken into account the RequiredPlays
                            'minus the plays scheduled for the current hour
                            'This then allows us to add the RequiredPlay number of copies of the current advert
                            'into each break for the current hour resulting
                            'in an obvious blockbooking from the players viewpoint
                            If isDoingForceAdverts Then
                                'Always get CountInfo for the current hour of the loop.
                                Dim count = advertinfoex.RequiredPlayCountInfo(hour)
                                ' E.g. required 3 with 1 already scheduled gives 2 attempts in
                                ' this hour.
                                requestedPlays = count.Count - advertinfoex.NumberPlaysScheduled(hour)
                            End If

                            'NB if we are doing ForceAdverts the loop below will model Blockbooking.

                            For addPlayCount = 1 To requestedPlays

                                If ct.IsCancellationRequested Then
                                    AddToAppLog(-1, "", Localisation.My.Resources.GeneralResources.CancelledText)
                                    Return False
                                End If

                                'loop through each advert Break Time
                                Dim iBreaksOrdered As New List(Of AdvertSchedulerBreak)([breaks].OrderBy(Function(b) b.BreakLength).ThenBy(Function(b) b.AdvertInfos.Count))

                                ' Counts breaks that refused this attempt; when all of them
                                ' refused, the remaining attempts are dropped.
                                Dim failCount As Integer = 0

                                'Try to add the advert into the ordered advert break
                                For Each orderedBreak In iBreaksOrdered

                                    'NB If the advert has already been added via Blockbooking then we need
                                    'to ensure that the previous Count has been reached.

                                    If Not advertinfoex.NumberPlaysScheduled(hour) <> advertinfoex.RequiredPlayCountInfo(hour).Count Then Exit For

                                    Dim failInfo As AdvertFailInfo = TryStuffAdvert(advertinfoex, orderedBreak, stageNumber, isDoingForceAdverts, addPlayCount)

                                    If failInfo.FailReason IsNot Nothing Then

                                        If Diagnostic Then AddToAppLog(hour, "", String.Format(My.Resources.DatabaseResources.AdvertNotAddedToBreakLogText, Localisation.My.Resources.GeneralResources.FailTextUpper, GetItemTitleForAppLog(advertinfoex), orderedBreak.BreakTime, If(failInfo.FailReason.HasValue, EnumDescription(failInfo.FailReason.Value), Localisation.My.Resources.GeneralResources.UnknownText)))
                                        ' Each refusal is stored on that break with the attempt
                                        ' number and related ids, later written in the caller's
                                        ' transaction.
                                        AddToRejectedItems(orderedBreak, New GaldeLio.MyriadDatabaseCore6.Schedule.RejectedItem(_Params.StationId, MyriadItemTypes.Advert, advertinfoex.Advert.MediaId, failInfo.FailReason.Value, addPlayCount, failInfo.RelatedId1, failInfo.RelatedId2, Nothing))
                                        failCount += 1

                                    End If

                                Next

                                ' Leaves the attempt loop once the hour's count is met.
                                If advertinfoex.NumberPlaysScheduled(hour) = advertinfoex.RequiredPlayCountInfo(hour).Count Then Exit For

                                ' If there are any failures then don't keep trying to get this reader into the remaining breaks
                                ' Once was enough for me
                                If failCount = iBreaksOrdered.Count Then
                                    ' Pushes the loop counter past requestedPlays so the For loop
                                    ' ends after this iteration.
                                    addPlayCount = requestedPlays + 1
                                End If

                            Next

                        Next

                    Next

                End If

            Next

            'NB  What is the algorithm supposed to do? For each day described by the current day only,
            'For each hour in the day, the next higher ranges will ALWAYS stuff the CORRECT range pick for that day

            Dim strictlyOneItemPerHour As Boolean = True
            ' Tracks hours whose range heading has been logged, so it appears once per hour for
            ' the day; strictlyOneItemPerHour is fixed True, limiting each non-forced sweep to one
            ' placement per hour.
            Dim stuffed As New Dictionary(Of Integer, Boolean)

            'NB Unless at Least there have been no any scheduled adverts in the breaks already
            'there WILL be no stuffing with adverts from the range days. 

            For stage = ScheduleStageEnum.RangeA To ScheduleStageEnum.RangeF

                'get ads with positive day attribute for stage
                Dim adInfos As List(Of AdvertInfo) = FilterAdverts(stage, dayLocal.ToUniversalTime, randomAdInfos)

                ' Each advert is worked to its range quota before the next one starts.
                For Each adinfo In adInfos

                    If ct.IsCancellationRequested Then
                        AddToAppLog(-1, "", Localisation.My.Resources.GeneralResources.CancelledText)
                        Return False
                    End If

                    ' Hours of this weekday whose entry is this stage's letter.
                    Dim hours = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).Hours.Where(Function(h) h.RequiredPlays = EnumDescription(stage)).ToList

                    If hours.Any Then

                        Dim alreadyScheduledCount = 0
                        For Each hour As AdvertLineHourAssignment In hours
                            ' Both locked plays and plays placed earlier today in those hours
                            ' count toward the range quota.
                            alreadyScheduledCount += adinfo.AlreadyScheduledInfo(hour.Hour) + adinfo.NumberPlaysScheduled(hour.Hour)
                        Next

                        Dim requiredCountForRange = 0

                        Select Case stage
                            ' A missing range quota counts as 0, so the advert is skipped.
                            Case ScheduleStageEnum.RangeA : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).ARangeRequiredPlays.GetValueOrDefault()
                            Case ScheduleStageEnum.RangeB : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).BRangeRequiredPlays.GetValueOrDefault
                            Case ScheduleStageEnum.RangeC : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).CRangeRequiredPlays.GetValueOrDefault
                            Case ScheduleStageEnum.RangeD : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).DRangeRequiredPlays.GetValueOrDefault
                            Case ScheduleStageEnum.RangeE : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).ERangeRequiredPlays.GetValueOrDefault
                            Case ScheduleStageEnum.RangeF : requiredCountForRange = adinfo.AdvertLine.Settings.WeekAssignment(dayLocal.DayOfWeek).FRangeRequiredPlays.GetValueOrDefault
                        End Select


                        'NB If the current value for the stage is greater than or equal its quota then there is no more work to do on the stage.

                        If alreadyScheduledCount >= requiredCountForRange Then Continue For


                        'NB This initial code should have little effect if the ranges are used exclusively for individual days of the week
                        'which is the intended way to use them.

                        'The dayAdvertBreaks here are intended to be a day of advert bookings not 24 hours.

                        Dim rangeHourNumbers As List(Of Integer) = hours.Select(Function(h) h.Hour).ToList
                        ' Candidate breaks are the unlocked ones in those hours whose category is
                        ' 0 or one of the advert's categories.
                        Dim rangeBreakLists As List(Of List(Of AdvertSchedulerBreak)) = dayAdvertBreaks.Where(Function(kvp) rangeHourNumbers.Contains(kvp.Key)).Select(Function(kvp) kvp.Value).ToList

                        Dim rangeBreaks As New List(Of AdvertSchedulerBreak)
                        For Each lst In rangeBreakLists
                            rangeBreaks.AddRange(lst.Where(Function(b) Not b.IsLocked AndAlso (b.BreakCategory = 0 Or adinfo.Categories.Contains(b.BreakCategory))).ToList)
                        Next

                        If rangeBreaks.Count = 0 Then
                            ' Logged to the day bucket; the sweeps below then find nothing to try.
                            AddToAppLog(-1, "", String.Format(My.Resources.DatabaseResources.AdvertValueCouldNotBePlacedIntoAnyBreaksBasedOnCategoryText, adinfo.Advert.MediaId, adinfo.Advert.MediaItem.ItemTitle))
                        End If

                        Dim addRangePass As Boolean

                        Try

                            ' One round normally; with full-schedule forcing a second round
                            ' ignores hard collisions and the one-per-hour limit.
                            Dim rounds = If(_StationSettings.Scheduling.AdvertsForceFullSchedule, 2, 1)
                            For rounds_count = 1 To rounds

                                Dim forcePass As Boolean = rounds_count = 2

                                'NB Whether you call the breaks in indexed order or random order or ordered by some criterion doesn't matter
                                'as we are guaranteed that they will eventually be used if we keep trying over and over again 
                                'as long as the necessary Breaks are available.

                                addRangePass = False

                                ' Sweeps repeat while any placement succeeds, and addedHours
                                ' resets each sweep. E.g. quota 3 with breaks at 9:15, 9:45 and
                                ' 10:30: the first sweep places one in hour 9 and one in hour 10,
                                ' and the second can use the other hour-9 break.
                                Do
                                    rangeBreaks = CType(ModGeneral.RandomizeList(rangeBreaks), List(Of AdvertSchedulerBreak))

                                    ' Shortest, then emptiest breaks are tried first; the shuffle
                                    ' decides among equals.
                                    Dim breaks As List(Of AdvertSchedulerBreak) = rangeBreaks.OrderBy(Function(b) b.BreakLength).ThenBy(Function(b) b.AdvertInfos.Count).ToList()

                                    'Cannot add 2 adverts with the same value in the same break
                                    Dim addedHours As New List(Of Integer)
                                    addRangePass = False

                                    For Each brk In breaks

                                        'NB Note that it is possible for the current hour to already have an advert in it whether because
                                        'the scheduler has added an advert for the current hour (if the flag is on) and other special day codes in previous days for the hour.

                                        If forcePass OrElse Not strictlyOneItemPerHour OrElse Not addedHours.Contains(brk.LogHour) Then

                                            If Not stuffed.ContainsKey(brk.LogHour) Then
                                                AddToAppLog(brk.LogHour, "", LOG_SEP_1)
                                                AddToAppLog(brk.LogHour, "", String.Format(My.Resources.DatabaseResources.ValueSchedulingBreaksStageRangesText, ModGeneral.ToShortDateTimeString(breakTimeUtc.ToLocalTime.Date.AddHours(brk.LogHour))))
                                                AddToAppLog(brk.LogHour, "", LOG_SEP_1)
                                                stuffed.Add(brk.LogHour, True)
                                            End If

                                            ' Range placement always counts as attempt 1 for
                                            ' logging and rejections.
                                            Dim failInfo As AdvertFailInfo = TryStuffAdvert(adinfo, brk, stage, forcePass, 1)
                                            'simple count add to brk
                                            If failInfo.FailReason IsNot Nothing Then

                                                If Diagnostic Then AddToAppLog(brk.LogHour, "", String.Format(My.Resources.DatabaseResources.AdvertNotAddedToBreakLogText, Localisation.My.Resources.GeneralResources.FailTextUpper, GetItemTitleForAppLog(adinfo), brk.BreakTime, If(failInfo.FailReason.HasValue, EnumDescription(failInfo.FailReason.Value), Localisation.My.Resources.GeneralResources.UnknownText)))
                                                AddToRejectedItems(brk, New GaldeLio.MyriadDatabaseCore6.Schedule.RejectedItem(_Params.StationId, MyriadItemTypes.Advert, adinfo.Advert.MediaId, failInfo.FailReason.Value, 1, failInfo.RelatedId1, failInfo.RelatedId2, Nothing))

                                            Else
                                                'Need to know that something was added in any range loop
                                                addRangePass = True
                                                ' The count includes this placement; reaching the
                                                ' quota jumps straight to the next advert.
                                                alreadyScheduledCount += 1

                                                If alreadyScheduledCount < requiredCountForRange Then

                                                    If strictlyOneItemPerHour And Not forcePass Then
                                                        ' The hour is blocked for the rest of this sweep
                                                        ' only.
                                                        addedHours.Add(brk.LogHour)
                                                    End If
                                                Else
                                                    'finished
                                                    GoTo NextAdvertInfo

                                                End If
                                            End If

                                            If alreadyScheduledCount >= requiredCountForRange Then GoTo NextAdvertInfo

                                        End If

                                    Next

                                Loop Until Not addRangePass

                                If alreadyScheduledCount >= requiredCountForRange Then GoTo NextAdvertInfo

                            Next

                        Catch ex As Exception

                        End Try

                    End If

' Jump target used once an advert's range quota is met.
NextAdvertInfo:
                Next

            Next

            'Now we write out the values for each of the records in the POI for each hour.

            'SECOND CHECK TO SEE IF WE HAVEN'T FILLED POI
            For r = dayAdvertBreaks.Keys.First To dayAdvertBreaks.Keys.Last

                ' Logs, per hour with breaks, how many times each candidate appears across all
                ' that hour's breaks, locked ones included.
                If dayAdvertBreaks.ContainsKey(r) Then

                    Dim [breaks] As List(Of AdvertSchedulerBreak) = dayAdvertBreaks(r)

                    If HasItems([breaks]) Then

                        breakTimeUtc = _Params.FirstHourToScheduleUtc.ToLocalTime.Date.AddHours(r).ToUniversalTime()

                        AddToAppLog(r, "", My.Resources.DatabaseResources.AdvertLogTotalsText)

                        For Each adinfo In randomAdInfos

                            Dim cc As Integer = 0
                            For Each brk In [breaks]
                                cc += brk.AdvertInfos.Where(Function(a) a.Advert.MediaId = adinfo.Advert.MediaId).Count
                            Next
                            AddToAppLog(r, "", String.Format(My.Resources.DatabaseResources.CountValueHasValuePlaysText, GetItemTitleForAppLog(adinfo), cc))
                        Next

                    End If


                End If

            Next

            'NB 2 more jigglers move top to last position
            'NB 2nd jiggler moves items with friction to other positions
            For Each kvp In dayAdvertBreaks

                ' Tops and tails are fixed before reordering, because Break_JiggleEx seeds both
                ' ends from the IsTop and IsTail flags; locked breaks keep their logged order.
                For Each b In kvp.Value
                    If Not b.IsLocked Then
                        Break_EnsureTopnTailPositions(b)
                        Break_JiggleEx(b)
                    End If
                Next

            Next

            SetCurrentProgress(Nothing, 100, Nothing)

            Return True

        End Function

#End Region

#End Region

#Region "Getting All Adverts Async Version"

        ''' <summary>
        ''' Loads adverts for the advert-lines station with all additional media information, which
        ''' the category, collision, note and date checks read; replaces any list from a previous
        ''' run.
        ''' </summary>
        Private Async Function ReadAllAdvertsAsync() As Task
            Dim params As New ReadAdvertsParams() With {.AdvertLinesStationId = _AdvertLinesStationId, .AdditionalInfo = MediaItemAdditionalInfoEnum.All}
            _AllAdverts = Await _MyriadDatabase.AdvertsStorage.ReadAdvertsAsync(params, True)
        End Function

#End Region

        ''' <summary>
        ''' Numeric order drives the loops: 0 to 2 for the hourly stages and 3 to 8 for the ranges.
        ''' The A to F descriptions match the letters in hour assignments through EnumDescription.
        ''' </summary>
        Private Enum ScheduleStageEnum As Integer
            DirectCountHard = 0
            DirectCountSoft = 1
            Force = 2
            <Description("A")>
            RangeA = 3
            <Description("B")>
            RangeB = 4
            <Description("C")>
            RangeC = 5
            <Description("D")>
            RangeD = 6
            <Description("E")>
            RangeE = 7
            <Description("F")>
            RangeF = 8
        End Enum

    End Class

End Namespace
