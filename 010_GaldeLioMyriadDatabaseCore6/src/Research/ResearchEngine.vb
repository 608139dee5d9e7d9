' Gathers research for one media item: its database record, smart info, vote counts from a remote
' voting service and how often it was played, each split into last-24-hours, 30-day, 3-month and
' optional total periods. LoadInformationAsync picks the station, loads its settings and starts
' the station-information read that vote queries depend on. ResearchMediaItemAsync builds a
' MediaItemResearch with empty periods marked Loading, optionally publishes it as the current
' Research, then runs the vote and play reads together. Each read replaces the periods with filled
' ones and raises ResearchUpdated with a flag saying which part changed. The station-information
' read and the vote read share a reset event, so votes wait until station information is known.
Imports System.Threading
Imports BroadcastDotRadio
Imports GaldeLio.BroadcastDotRadioVoting
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Localisation

Namespace Research

   Public Class ResearchEngine
      Implements ComponentModel.INotifyPropertyChanged

      Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

      ''' <summary>
      ''' Raises PropertyChanged for the given property name; every setter below routes its change
      ''' notification through here.
      ''' </summary>
      Protected Friend Sub NotifyPropertyChanged(propName As String)
         RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
      End Sub

      Private _MyriadDatabase As MyriadDatabase

      Public Property MyriadDatabase As MyriadDatabase
         Get
            Return _MyriadDatabase
         End Get
         Set(value As MyriadDatabase)
            ' While the field is Nothing, any assignment, even Nothing, is stored and raises a
            ' notification; otherwise only a value that is not Equal to the current one does.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
               _MyriadDatabase = value
               NotifyPropertyChanged(NameOf(MyriadDatabase))
            End If
         End Set
      End Property

      Private _StationInfo As StationInfoViewModel

      Public Property StationInfo As StationInfoViewModel
         Get
            Return _StationInfo
         End Get
         Set(value As StationInfoViewModel)
            If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
               _StationInfo = value
               NotifyPropertyChanged(NameOf(StationInfo))
               If _StationInfo IsNot Nothing Then
                  ' Settings come from the family-settings station id, not the station id, and
                  ' this dereferences _MyriadDatabase, so MyriadDatabase must be assigned before a
                  ' non-null StationInfo.
                  StationSettings = _MyriadDatabase.GetStationSettings(_StationInfo.Model.FamilySettingsStationId, True)
                  If SmartInfoEngine IsNot Nothing Then
                     SmartInfoEngine.StationId = _StationInfo.Model.StationId
                  End If
               Else
                  ' With no station, smart info is pointed at station 0 and the settings are
                  ' cleared.
                  If SmartInfoEngine IsNot Nothing Then
                     SmartInfoEngine.StationId = 0
                  End If
                  StationSettings = Nothing
               End If
            End If
         End Set
      End Property

      Private _StationSettings As StationSettings

      Public Property StationSettings As StationSettings
         Get
            Return _StationSettings
         End Get
         Set(value As StationSettings)
            If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(value) Then
               _StationSettings = value
               NotifyPropertyChanged(NameOf(StationSettings))
            End If
         End Set
      End Property

      ''' <summary>
      ''' Station record from the voting service; ReadBDotRStationInformationAsync sets it, and it
      ''' stays Nothing when there is no API key or the read fails. ReadVoteDataAsync takes its ID
      ''' for every vote query.
      ''' </summary>
      Private _BrStationInformation As BRStationInformation

      Public Function GetStationId() As Integer
         ' Yields 0 when there is no station or model, because the null-propagated Integer?
         ' defaults to 0.
         Return (StationInfo?.Model?.StationId).GetValueOrDefault
      End Function

      Public Function GetStationAttributesId() As Integer
         ' Return Nothing from an Integer function returns 0, so callers get 0 when the database
         ' or station model is missing.
         If MyriadDatabase Is Nothing OrElse StationInfo?.Model Is Nothing Then Return Nothing
         Return MyriadDatabase.GetStationAttributesId(GetStationId)
      End Function

      Private WithEvents _SmartInfoEngine As SmartInfoEngine

      Public Property SmartInfoEngine As SmartInfoEngine
         Get
            Return _SmartInfoEngine
         End Get
         Set(value As SmartInfoEngine)
            If _SmartInfoEngine Is Nothing OrElse Not _SmartInfoEngine.Equals(value) Then
               _SmartInfoEngine = value
               NotifyPropertyChanged(NameOf(SmartInfoEngine))
            End If
         End Set
      End Property

      ''' <summary>
      ''' Combined flags that ResearchMediaItemAsync requires on a media item; an item lacking any
      ''' of them is read again from the database.
      ''' </summary>
      Public Function GetMediaDesiredInformationLevel() As GaldeLio.MyriadCore6.MediaItemAdditionalInfoEnum
         Return MyriadCore6.MediaItemAdditionalInfoEnum.GetSongCompositionQuick Or MyriadCore6.MediaItemAdditionalInfoEnum.GetQuickLog Or MyriadCore6.MediaItemAdditionalInfoEnum.GetMoreInfo
      End Function

      Private Function GetNewVotesLast24Hours() As VotePeriod
         Dim period As VotePeriod = New VotePeriod With {.Caption = My.Resources.DateTimeResources.Last24HoursText}
         ' Starts one minute after this moment yesterday, so a run at 10:00 UTC covers 10:01
         ' yesterday up to now, grouped hourly.
         period.PeriodStartUtc = DateTime.UtcNow.AddDays(-1).AddMinutes(1)
         period.PeriodEndUtc = DateTime.UtcNow
         period.PointInterval = PointIntervalEnum.Hourly
         Return period
      End Function

      Private Function GetNewVotesLast30Days() As VotePeriod
         Dim period As VotePeriod = New VotePeriod With {.Caption = My.Resources.DateTimeResources.Last30DaysText}
         ' Local midnight 29 days back, converted to UTC, so today plus the 29 previous calendar
         ' days give 30 daily buckets.
         period.PeriodStartUtc = DateTime.Now.Date.AddDays(-29).ToUniversalTime
         period.PeriodEndUtc = DateTime.UtcNow
         period.PointInterval = PointIntervalEnum.Daily
         Return period
      End Function

      Private Function GetNewVotesLast3Months() As VotePeriod
         Dim period As VotePeriod = New VotePeriod With {.Caption = My.Resources.DateTimeResources.Last3MonthsText}
         ' Local midnight three months back converted to UTC, grouped into weeks.
         period.PeriodStartUtc = DateTime.Now.Date.AddMonths(-3).ToUniversalTime
         period.PeriodEndUtc = DateTime.UtcNow
         period.PointInterval = PointIntervalEnum.Weekly
         Return period
      End Function

      Private _FirstLogItemDateUtc As DateTime?

      Private Function GetNewVotesTotal() As VotePeriod
         ' Lazily caches the date of the first shared playout log sequence; it is read only while
         ' the cache is empty, and a first sequence whose base is not above 0 leaves it empty, so
         ' the next call tries again.
         If _FirstLogItemDateUtc Is Nothing AndAlso _MyriadDatabase IsNot Nothing Then
            Dim sharedPlayoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(GetStationId, True)
            If sharedPlayoutLog IsNot Nothing Then
               Dim firstLogSequence As LogItemSequence = sharedPlayoutLog.ReadFirstSequence
               If firstLogSequence.SequenceBase > 0 Then
                  _FirstLogItemDateUtc = firstLogSequence.SequenceBaseDateTimeUtc
               End If
            End If
         End If
         Dim period As VotePeriod = New VotePeriod With {.Caption = My.Resources.GeneralResources.TotalText}
         period.PointInterval = PointIntervalEnum.Monthly
         ' A fixed UTC start is used only when no first log date could be found.
         period.PeriodStartUtc = New DateTime(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc)
         period.PeriodEndUtc = DateTime.UtcNow
         If _FirstLogItemDateUtc.HasValue Then
            period.PeriodStartUtc = _FirstLogItemDateUtc.Value
         End If
         Return period
      End Function

      Friend Function GetNewNumberPlaysLast24Hours() As NumberPlaysPeriod
         Dim period As NumberPlaysPeriod = New NumberPlaysPeriod With {.Caption = My.Resources.DateTimeResources.Last24HoursText}
         period.PeriodStartUtc = RoundUpToHour(DateTime.UtcNow.AddDays(-1))
         ' The end is the start plus one day and one hour less a minute, so the window reaches
         ' just under 25 hours past the result of RoundUpToHour.
         period.PeriodEndUtc = period.PeriodStartUtc.AddDays(1).AddHours(1).AddMinutes(-1)
         period.PointInterval = PointIntervalEnum.Hourly
         Return period
      End Function

      Friend Function GetNewNumberPlaysLast30Days() As NumberPlaysPeriod
         Dim period As NumberPlaysPeriod = New NumberPlaysPeriod With {.Caption = My.Resources.DateTimeResources.Last30DaysText}
         period.PeriodStartUtc = DateTime.Now.Date.AddDays(-29).ToUniversalTime
         period.PeriodEndUtc = DateTime.UtcNow
         period.PointInterval = PointIntervalEnum.Daily
         Return period
      End Function

      Friend Function GetNewNumberPlaysLast3Months() As NumberPlaysPeriod
         Dim period As NumberPlaysPeriod = New NumberPlaysPeriod With {.Caption = My.Resources.DateTimeResources.Last3MonthsText}
         period.PeriodStartUtc = DateTime.Now.Date.AddMonths(-3).ToUniversalTime
         period.PeriodEndUtc = DateTime.UtcNow
         period.PointInterval = PointIntervalEnum.Weekly
         Return period
      End Function

      Friend Function GetNewNumberPlaysTotal() As NumberPlaysPeriod
         ' Shares the _FirstLogItemDateUtc cache with GetNewVotesTotal, so whichever runs first
         ' fills it for both.
         If _FirstLogItemDateUtc Is Nothing AndAlso _MyriadDatabase IsNot Nothing Then
            Dim sharedPlayoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(GetStationId, True)
            If sharedPlayoutLog IsNot Nothing Then
               Dim firstLogSequence As LogItemSequence = sharedPlayoutLog.ReadFirstSequence
               If firstLogSequence.SequenceBase > 0 Then
                  _FirstLogItemDateUtc = firstLogSequence.SequenceBaseDateTimeUtc
               End If
            End If
         End If
         Dim period As NumberPlaysPeriod = New NumberPlaysPeriod With {.Caption = My.Resources.GeneralResources.TotalText}
         period.PointInterval = PointIntervalEnum.Monthly
         period.PeriodStartUtc = New DateTime(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc)
         period.PeriodEndUtc = DateTime.UtcNow
         If _FirstLogItemDateUtc.HasValue Then
            period.PeriodStartUtc = _FirstLogItemDateUtc.Value
            ' The caption reads "From" followed by the first log date in local time as a
            ' three-letter month, an apostrophe and a two-digit year.
            period.IntervalCaptionOverride = "From " & _FirstLogItemDateUtc.Value.ToLocalTime.ToString("MMM \'yy")
         End If
         Return period
      End Function

      ''' <summary>
      ''' Raised when Research is replaced, and again by each background read once its part of a
      ''' research object is filled, with OnlyVotesUpdated or OnlyNumberPlaysUpdated set.
      ''' </summary>
      Public Event ResearchUpdated(sender As ResearchEngine, e As MediaItemResearchChangedEventArgs)

      Private _Research As MediaItemResearch

      Public Property Research As MediaItemResearch
         Get
            Return _Research
         End Get
         Set(value As MediaItemResearch)
            If _Research Is Nothing OrElse Not _Research.Equals(value) Then
               _Research = value

               NotifyPropertyChanged(NameOf(Research))
               ' The clear command depends on Research being non-null, so its enabled state is
               ' refreshed on every change.
               ClearResearchCommand.RaiseCanExecuteChanged()
               Dim e As MediaItemResearchChangedEventArgs = New MediaItemResearchChangedEventArgs With {.Research = value}

               RaiseEvent ResearchUpdated(Me, e)
            End If
         End Set
      End Property

      ''' <summary>
      ''' Starts set, meaning no station-information read is running;
      ''' ReadBDotRStationInformationAsync resets it for the length of its read and
      ''' ReadVoteDataAsync waits on it.
      ''' </summary>
      Private ReadOnly _ReadingBrStationInformation As ManualResetEventSlim = New ManualResetEventSlim(True)

      Public Async Function LoadInformationAsync() As Task(Of Boolean)
         If _StationInfo Is Nothing Then
            ' With no station chosen yet, asks the database for the view model for station id 0;
            ' assigning it through the property also loads settings and updates smart info.
            StationInfo = _MyriadDatabase?.GetStationInfoViewModel(0)
         End If

         If _StationInfo IsNot Nothing Then
            'get all info for Station
            StationSettings = _MyriadDatabase.GetStationSettings(_StationInfo.Model.FamilySettingsStationId, True)

            If SmartInfoEngine IsNot Nothing Then
               SmartInfoEngine.StationId = _StationInfo.Model.StationId
            End If

            ' Returns True only after the station-information read has finished, successfully or
            ' not.
            Await ReadBDotRStationInformationAsync()
            Return True
         Else
            Return False
         End If
      End Function

      ''' <summary>
      ''' Token source of the most recent research that was started with cancelAnyRunningResearch;
      ''' the next such call cancels and disposes it.
      ''' </summary>
      Private _Cts As CancellationTokenSource

      Private Async Function ReadBDotRStationInformationAsync() As Task
         ' Cleared first so information from a previous station is never used while this read runs
         ' or after it fails.
         _BrStationInformation = Nothing
         If StationInfo?.Model?.BRApiKey IsNot Nothing AndAlso StationInfo?.Model?.BRApiKey <> "" Then
            ' Reset before the request so a concurrent ReadVoteDataAsync waits rather than
            ' treating missing information as disabled.
            _ReadingBrStationInformation.Reset()
            Try
               Dim response As ObjectResult(Of BRStationInformation) = Await BroadcastDotRadio.ReadStationInformationAsync(StationInfo?.Model?.BRApiKey)
               If response?.Result IsNot Nothing Then
                  _BrStationInformation = response.Result
               Else
                  _BrStationInformation = Nothing
               End If
            Catch ex As Exception

            Finally
               ' Set in Finally so waiters are released whether the request succeeds, returns
               ' nothing or throws.
               _ReadingBrStationInformation.Set()
            End Try
         End If
      End Function

      Private Function CanClearResearch() As Boolean
         Return Research IsNot Nothing
      End Function

      Private Sub ClearResearch()
         Research = Nothing
      End Sub

      ''' <summary>
      ''' Prism command bound to clearing; CanClearResearch keeps it disabled while Research is
      ''' Nothing.
      ''' </summary>
      Public ReadOnly Property ClearResearchCommand As Prism.Commands.DelegateCommand = New Prism.Commands.DelegateCommand(AddressOf ClearResearch, AddressOf CanClearResearch)

      Public Async Function ResearchMediaItemAsync(mediaItem As MediaItem, params As ResearchItemParams, setAsCurrentItem As Boolean, cancelAnyRunningResearch As Boolean) As Task(Of MediaItemResearch)
         If mediaItem Is Nothing Then Return Nothing

         ' When the item would become current and is already the current research item, nothing is
         ' redone and Nothing is returned.
         If setAsCurrentItem AndAlso
            Research?.MediaItemViewModel IsNot Nothing AndAlso
            Research.MediaItemViewModel.MediaId = mediaItem.MediaId Then Return Nothing

         If params Is Nothing Then params = New ResearchItemParams

         Dim itemVM As MediaItemViewModel = New MediaItemViewModel(mediaItem, False)
         ' Fills the view model with station-specific values from the database before the research
         ' object wraps it.
         DbCoreShared.SetMediaItemViewModelFromDatabase(itemVM, _MyriadDatabase, GetStationId, GetStationAttributesId)

         Dim itemResearch As MediaItemResearch = New MediaItemResearch(itemVM)

         ' Periods are placed empty, marked Loading below, so a bound view can show captions
         ' before data arrives; total periods are made only when requested.
         If params.ReadTotalVotes Then itemResearch.VotesTotal = GetNewVotesTotal()
         itemResearch.VotesLast3Months = GetNewVotesLast3Months()
         itemResearch.VotesLast30Days = GetNewVotesLast30Days()
         itemResearch.VotesLast24Hours = GetNewVotesLast24Hours()

         If params.ReadTotalPlays Then itemResearch.NumberPlaysTotal = GetNewNumberPlaysTotal()
         itemResearch.NumberPlaysLast3Months = GetNewNumberPlaysLast3Months()
         itemResearch.NumberPlaysLast30Days = GetNewNumberPlaysLast30Days()
         itemResearch.NumberPlaysLast24Hours = GetNewNumberPlaysLast24Hours()

         itemResearch.VoteInfoLevel = ResearchInformationLevelEnum.Loading
         itemResearch.NumberPlaysInfoLevel = ResearchInformationLevelEnum.Loading

         ' Published before any awaited work, so listeners see the Loading state straight away.
         If setAsCurrentItem Then Research = itemResearch

         ' Only callers that ask for cancellation cancel the previous run and register their own
         ' source; other calls keep a private source that nothing else cancels.
         If cancelAnyRunningResearch AndAlso _Cts IsNot Nothing Then
            _Cts?.Cancel()
            _Cts?.Dispose()
            _Cts = Nothing
         End If
         Dim cts As CancellationTokenSource = New CancellationTokenSource
         Dim ct As CancellationToken = cts.Token
         If cancelAnyRunningResearch Then _Cts = cts

         Dim taskList As List(Of Task) = New List(Of Task)
         Dim smartInfoTask As Task(Of SmartInfoItem) = Nothing

         'smartinfo
         If params.ReadSmartInfo AndAlso _SmartInfoEngine IsNot Nothing Then
            If params.SmartInfoSongFactsType.HasValue Then _SmartInfoEngine.SongfactsFactType = params.SmartInfoSongFactsType.Value
            ' Smart info starts before any start delay; its third argument is True only when there
            ' is no delay, and its task is awaited with the others only when WaitForSmartInfo is
            ' set.
            smartInfoTask = _SmartInfoEngine.DisplayMediaItemAsync(itemVM.MediaItem, Nothing, params.StartDelay = TimeSpan.Zero, True)
            If params.WaitForSmartInfo Then taskList.Add(smartInfoTask)
         End If

         Try
            If params.StartDelay > TimeSpan.Zero Then
               ' Cancelling the registered source during the delay throws TaskCanceledException,
               ' and the method then returns Nothing.
               Await Task.Delay(params.StartDelay, ct)
            End If
         Catch tce As TaskCanceledException
            Return Nothing
         Catch ex As Exception

         End Try

         Dim requiredMediaInfoLevel = GetMediaDesiredInformationLevel()

         ' The AND keeps only required flags the item already has; unless all three are present
         ' the full item is read again, and a failed read ends with Nothing.
         If mediaItem Is Nothing OrElse ((mediaItem.InformationLevel And requiredMediaInfoLevel) <> requiredMediaInfoLevel) Then
            mediaItem = _MyriadDatabase.Media.ReadItem(mediaItem.MediaId,
                                                                   GetStationId,
                                                                   GetStationAttributesId,
                                                                   requiredMediaInfoLevel, 0, True, True)

            If mediaItem Is Nothing Then
               Return Nothing
            Else
               itemVM.MediaItem = mediaItem
            End If
         End If

         ' Built after any re-read so both the vote read and the play read work from the complete
         ' item.
         itemResearch.MediaItemInfoViewModel = New MediaItemInfoViewModel(itemVM, 0)

         ' Votes are read only for items of the voting-service type and only when asked for.
         If mediaItem.ItemType = MyriadCore6.MediaItemTypes.BroadcastDotRadio AndAlso params.ReadVotes Then
            Dim voteTask As Task = ReadVoteDataAsync(itemResearch, params, ct)
            taskList.Add(voteTask)
         End If

         If params.ReadNumberPlays Then
            Dim readPlaysTask As Task = ReadTotalPlaysDataAsync(itemResearch, params, ct)
            taskList.Add(readPlaysTask)
         End If

         If taskList.Any Then
            ' The vote, play and awaited smart info tasks run together; if one throws, this Await
            ' rethrows.
            Await Task.WhenAll(taskList)
         End If

         If params.ReadSmartInfo Then
            ' Reading Result blocks until the smart info task finishes when it was not awaited
            ' above.
            If smartInfoTask?.Result IsNot Nothing Then
               itemResearch.SmartInfo = smartInfoTask?.Result
            End If
         End If

         Return itemResearch
      End Function

      ''' <summary>
      ''' Fills fresh vote periods from the voting service, then swaps them into the research and
      ''' raises ResearchUpdated with OnlyVotesUpdated.
      ''' </summary>
      Public Async Function ReadVoteDataAsync(research As MediaItemResearch, params As ResearchItemParams, Optional ct As CancellationToken = Nothing) As Task
         ' Cancellation is checked here and in the station-information wait; the per-period
         ' requests take no token.
         If ct.IsCancellationRequested Then Exit Function


         ' When StationSettings or Scheduling is Nothing the comparison yields Nothing, which If
         ' treats as False, so only an explicit False disables votes.
         If StationSettings?.Scheduling?.ResearchShowBRVotes = False Then
            research.VoteInfoLevel = ResearchInformationLevelEnum.Disabled
            Exit Function
         End If

         ' No information while the event is set means no read is running and none succeeded, so
         ' votes are disabled without waiting.
         If _BrStationInformation Is Nothing AndAlso _ReadingBrStationInformation.IsSet Then
            research.VoteInfoLevel = ResearchInformationLevelEnum.Disabled
            Exit Function
         End If

         research.VoteInfoLevel = ResearchInformationLevelEnum.Loading

         Dim votesLast24 As VotePeriod = GetNewVotesLast24Hours()
         Dim votesLast30Days As VotePeriod = GetNewVotesLast30Days()
         Dim votesLast3Months As VotePeriod = GetNewVotesLast3Months()
         Dim votesTotal As VotePeriod = Nothing

         If params.ReadTotalVotes Then votesTotal = GetNewVotesTotal()

         Dim votePeriods As List(Of VotePeriod) = New List(Of VotePeriod)
         votePeriods.Add(votesLast24)
         votePeriods.Add(votesLast30Days)
         votePeriods.Add(votesLast3Months)
         If params.ReadTotalVotes Then votePeriods.Add(votesTotal)


         'first read the station info
         Try
            ' Blocks the current thread for up to 5000 ms; a timeout writes the timed-out text
            ' into each period's ErrorText and marks results ready.
            If Not _ReadingBrStationInformation.Wait(5000, ct) Then
               'timed out
               votesLast24.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
               votesLast30Days.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
               votesLast3Months.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
               If votesTotal IsNot Nothing Then votesTotal.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
               research.VoteInfoLevel = ResearchInformationLevelEnum.Results
               Exit Function
            End If
         Catch ex As Exception
            votesLast24.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
            votesLast30Days.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
            votesLast3Months.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
            If votesTotal IsNot Nothing Then votesTotal.ErrorText = My.Resources.DatabaseResources.TimedOutWaitingForStationInformationText
            research.VoteInfoLevel = ResearchInformationLevelEnum.Results
            Exit Function
         End Try

         ' The read finished without station information, so there is no station ID to query with.
         If _BrStationInformation Is Nothing Then
            research.VoteInfoLevel = ResearchInformationLevelEnum.Disabled
            Exit Function
         End If

         Dim voteModId As Integer = _BrStationInformation.ID
         Dim voteApiKey As String = _StationInfo?.Model?.BRApiKey
         ' The title passes through RemoveTextInChevrons but is not sent with the requests below.
         Dim mediaItemTitle = RemoveTextInChevrons(research.MediaItemViewModel.ItemTitle)

         For Each period In votePeriods
            Dim voteGrouping As VoteGroupingEnum = VoteGroupingEnum.day
            ' Maps the period's chart interval to the service's grouping; any other interval keeps
            ' the day grouping.
            Select Case period.PointInterval
               Case PointIntervalEnum.Hourly
                  voteGrouping = VoteGroupingEnum.hour
               Case PointIntervalEnum.Daily
                  voteGrouping = VoteGroupingEnum.day
               Case PointIntervalEnum.Weekly
                  voteGrouping = VoteGroupingEnum.week
               Case PointIntervalEnum.Monthly
                  voteGrouping = VoteGroupingEnum.month
            End Select
            ' One request per period, each awaited in turn, using the station ID, the API key and
            ' the item's media id.
            Dim response As ObjectResult(Of BdotRMediaItemVoteResponse) = Await BroadcastDotRadioVoting.ReadVoteDataAsync(voteModId, voteApiKey, research.MediaItemInfoViewModel.MediaItemViewModel.MediaId, period.PeriodStartUtc, period.PeriodEndUtc, voteGrouping)
            If response Is Nothing Then
               period.ErrorText = My.Resources.GeneralResources.UnknownErrorText
            Else
               ' A non-empty failure or exception message is shown on the period instead of
               ' points.
               If response.FailOrExceptionMessage > "" Then
                  period.ErrorText = response.FailOrExceptionMessage
               Else
                  ' When Result or body is Nothing the check yields Nothing, treated as False, so
                  ' the period keeps no points.
                  If response?.Result?.body.HasItems Then
                     For Each votes In response.Result.body
                        If votes IsNot Nothing Then
                           Dim point As VotePoint = New VotePoint
                           Dim pointDateUtc = votes.PointDateUtc
                           Dim pointDateLocal = pointDateUtc.ToLocalTime
                           Select Case period.PointInterval
                              Case PointIntervalEnum.Hourly
                                 ' Hourly points use the general short date and time pattern of
                                 ' the current culture.
                                 point.Caption = votes.PointDateUtc.ToLocalTime.ToString("g")
                              Case PointIntervalEnum.Daily
                                 point.Caption = pointDateLocal.ToString("dd MMM")
                              Case PointIntervalEnum.Weekly
                                 ' Weekly points snap to StartOfWeek and caption a seven-day span
                                 ' from that day to six days later.
                                 pointDateLocal = StartOfWeek(pointDateLocal)
                                 point.Caption = pointDateLocal.ToString("dd MMM") & " - " & pointDateLocal.AddDays(6).ToString("dd MMM")
                              Case PointIntervalEnum.Monthly
                                 ' Monthly points move to the first day of their local month.
                                 pointDateLocal = New DateTime(pointDateLocal.Year, pointDateLocal.Month, 1)
                                 point.Caption = pointDateLocal.ToString("MMM \'yy")
                           End Select
                           point.BucketStart = pointDateLocal
                           point.PositiveVotes = votes.PositiveVotes
                           point.NegativeVotes = votes.NegativeVotes
                           period.Points.Add(point)
                        End If
                     Next

                     Dim points = period.Points
                     ' Period totals add absolute values, so a count reported as negative still
                     ' adds to its total.
                     period.PositiveVotes = (From p In points Select Math.Abs(p.PositiveVotes)).Sum
                     period.NegativeVotes = (From p In points Select Math.Abs(p.NegativeVotes)).Sum
                  End If
               End If
            End If
         Next
         ' The newly built periods replace those set by ResearchMediaItemAsync; VotesTotal becomes
         ' Nothing when totals were not requested.
         research.VotesTotal = votesTotal
         research.VotesLast3Months = votesLast3Months
         research.VotesLast30Days = votesLast30Days
         research.VotesLast24Hours = votesLast24
         research.VoteInfoLevel = ResearchInformationLevelEnum.Results
         RaiseEvent ResearchUpdated(Me, New MediaItemResearchChangedEventArgs With {.Research = research, .OnlyVotesUpdated = True})
      End Function

      ''' <summary>
      ''' Fills fresh play-count periods from the station's scheduled log history, then swaps them
      ''' into the research and raises ResearchUpdated with OnlyNumberPlaysUpdated.
      ''' </summary>
      Public Async Function ReadTotalPlaysDataAsync(research As MediaItemResearch, params As ResearchItemParams, Optional ct As CancellationToken = Nothing) As Task
         If research Is Nothing OrElse research.MediaItemViewModel Is Nothing Then
            If research IsNot Nothing Then research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.Disabled
            Exit Function
         End If

         If ct.IsCancellationRequested Then Exit Function

         research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.Loading

         Dim playedItem As MediaItem = research.MediaItemViewModel?.MediaItem
         ' Items without a positive media id cannot be looked up in the log.
         If playedItem Is Nothing OrElse playedItem.MediaId <= 0 Then
            research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.NoResults
            Exit Function
         End If

         Dim sharedLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(GetStationId, True)
         If sharedLog Is Nothing Then
            research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.NoResults
            Exit Function
         End If

         ' Takes the widest span covered by all existing periods so the history is read once. With
         ' periods of 24 hours, 30 days and 3 months, the 3-month start and the latest end are
         ' used.
         Dim fromDate As DateTime = research.NumberPlaysLast24Hours.PeriodStartUtc
         Dim toDate As DateTime = research.NumberPlaysLast24Hours.PeriodEndUtc
         For Each interval In {research.NumberPlaysLast30Days,
                               research.NumberPlaysLast3Months,
                               research.NumberPlaysTotal}
            If interval IsNot Nothing Then
               If interval.PeriodStartUtc < fromDate Then fromDate = interval.PeriodStartUtc
               If interval.PeriodEndUtc > toDate Then toDate = interval.PeriodEndUtc
            End If
         Next
         ' Reads history for the span and media id into
         ' MediaItemInfoViewModel.ScheduledLogHistory; an empty history counts as no results.
         Dim Ok As Boolean = Await research.MediaItemInfoViewModel.ReadScheduledLogHistoryAsync(_MyriadDatabase, GetStationId, fromDate, toDate, playedItem.MediaId, Nothing, True, ct, True)
         If Ok AndAlso research.MediaItemInfoViewModel?.ScheduledLogHistory.HasItems Then

            ' Builds new periods rather than filling the placeholders; the total period exists
            ' only when ReadTotalPlays is set.
            Dim numberPlaysTotal As NumberPlaysPeriod = If(params.ReadTotalPlays, GetNewNumberPlaysTotal, Nothing)
            Dim numberPlaysLast3Months As NumberPlaysPeriod = GetNewNumberPlaysLast3Months()
            Dim numberPlaysLast30Days As NumberPlaysPeriod = GetNewNumberPlaysLast30Days()
            Dim numberPlaysLast24 As NumberPlaysPeriod = GetNewNumberPlaysLast24Hours()

            Dim numberPlaysPeriods As List(Of NumberPlaysPeriod) = New List(Of NumberPlaysPeriod)
            numberPlaysPeriods.Add(numberPlaysLast24)
            numberPlaysPeriods.Add(numberPlaysLast30Days)
            numberPlaysPeriods.Add(numberPlaysLast3Months)
            If params.ReadTotalPlays Then numberPlaysPeriods.Add(numberPlaysTotal)

            'expand the number plays periods for each interval:
            For Each playsPeriod In numberPlaysPeriods
               Select Case playsPeriod.PointInterval
                  Case PointIntervalEnum.Hourly
                     Dim start As DateTime = playsPeriod.PeriodStartUtc.ToLocalTime
                     ' The end is one day less a minute past the start, so stepping by an hour
                     ' from the start yields exactly 24 hourly points.
                     Dim [end] As DateTime = start.AddDays(1).AddMinutes(-1)
                     Do While start <= [end]
                        Dim point As NumberPlaysPoint = New NumberPlaysPoint With {.PointDateLocal = start, .Caption = start.ToString("ddd HH:00")}
                        playsPeriod.Points.Add(point)
                        start = start.AddHours(1)
                     Loop
                  Case PointIntervalEnum.Daily
                     Dim start As DateTime = playsPeriod.PeriodStartUtc.ToLocalTime.Date
                     Dim [end] As Date = playsPeriod.PeriodEndUtc.ToLocalTime.Date
                     Do While start <= [end]
                        Dim point As NumberPlaysPoint = New NumberPlaysPoint With {.PointDateLocal = start, .Caption = start.ToString("dd MMM")}
                        playsPeriod.Points.Add(point)
                        start = start.AddDays(1)
                     Loop
                  Case PointIntervalEnum.Weekly
                     ' Weekly buckets begin at StartOfWeek of the local start date and step seven
                     ' days while the start is not past the end date.
                     Dim start As DateTime = StartOfWeek(playsPeriod.PeriodStartUtc.ToLocalTime.Date)
                     Dim [end] As Date = playsPeriod.PeriodEndUtc.ToLocalTime.Date
                     Do While start <= [end]
                        Dim point As NumberPlaysPoint = New NumberPlaysPoint With {.PointDateLocal = start, .Caption = start.ToString("dd MMM") & " - " & start.AddDays(6).ToString("dd MMM")}
                        playsPeriod.Points.Add(point)
                        start = start.AddDays(7)
                     Loop
                  Case PointIntervalEnum.Monthly
                     ' Monthly buckets begin on the first of the start's local month and step one
                     ' month at a time.
                     Dim start As DateTime = New DateTime(playsPeriod.PeriodStartUtc.ToLocalTime.Year, playsPeriod.PeriodStartUtc.ToLocalTime.Month, 1)
                     Dim [end] As Date = playsPeriod.PeriodEndUtc.ToLocalTime.Date
                     Do While start <= [end]
                        Dim point As NumberPlaysPoint = New NumberPlaysPoint With {.PointDateLocal = start, .Caption = start.ToString("MMM \'yy")}
                        playsPeriod.Points.Add(point)
                        start = start.AddMonths(1)
                     Loop
               End Select
            Next

            ' Each history entry is added to every period whose local date range IsInRange reports
            ' it in, so one play can count in several periods.
            For Each result In research.MediaItemInfoViewModel.ScheduledLogHistory
               Dim logDateTimeUtc As DateTime = result.ScheduledDate
               Dim logDateTimeLocal As DateTime = logDateTimeUtc.ToLocalTime
               Dim logDateTimeUtcRounded As DateTime = result.ScheduledDate.ToUniversalTime
               For Each playsPeriod In numberPlaysPeriods
                  If logDateTimeLocal.IsInRange(playsPeriod.PeriodStartUtc.ToLocalTime.Date,
                                                playsPeriod.PeriodEndUtc.ToLocalTime.Date) Then
                     Select Case playsPeriod.PointInterval
                        Case PointIntervalEnum.Hourly
                           ' Each of the 24 per-hour counts is placed at the entry's local time
                           ' plus the hour index; an hour with no matching point is skipped, not
                           ' added.
                           For hour As Integer = 0 To 23
                              If result.HourCount IsNot Nothing AndAlso
                                 hour < result.HourCount.Count AndAlso
                                 result.HourCount(hour) IsNot Nothing Then
                                 If result.HourCount(hour).ItemPlayCount > 0 Then
                                    Dim PlayStartDateTimeLocal As DateTime = logDateTimeLocal.AddHours(hour)
                                    Dim point As NumberPlaysPoint = playsPeriod.Points.FirstOrDefault(Function(p) IsSameHour(p.PointDateLocal, PlayStartDateTimeLocal))
                                    If point IsNot Nothing Then
                                       point.TotalPlays += result.HourCount(hour).ItemPlayCount
                                    End If
                                 End If
                              End If
                           Next
                        Case PointIntervalEnum.Daily
                           Dim PlayDateTimeLocal As Date = logDateTimeLocal.Date
                           Dim point As NumberPlaysPoint = playsPeriod.Points.FirstOrDefault(Function(p) p.PointDateLocal = PlayDateTimeLocal)
                           ' Daily, weekly and monthly buckets missing from the expansion are
                           ' created here, unlike hourly ones.
                           If point Is Nothing Then
                              point = New NumberPlaysPoint With {.PointDateLocal = PlayDateTimeLocal,
                                                                  .Caption = PlayDateTimeLocal.ToString("dd MMM")}
                              playsPeriod.Points.Add(point)
                           End If
                           point.TotalPlays += result.GetTotalItemPlayCount
                        Case PointIntervalEnum.Weekly
                           Dim weekStartLocal As DateTime = StartOfWeek(logDateTimeLocal)
                           Dim point As NumberPlaysPoint = playsPeriod.Points.FirstOrDefault(Function(p) p.PointDateLocal = weekStartLocal)
                           If point Is Nothing Then
                              point = New NumberPlaysPoint With {.PointDateLocal = weekStartLocal}
                              point.Caption = weekStartLocal.ToString("dd MMM") & " - " & weekStartLocal.AddDays(6).ToString("dd MMM")
                              playsPeriod.Points.Add(point)
                           End If
                           point.TotalPlays += result.GetTotalItemPlayCount
                        Case PointIntervalEnum.Monthly
                           Dim logMonth As DateTime = New DateTime(logDateTimeLocal.Year, logDateTimeLocal.Month, 1)
                           Dim point As NumberPlaysPoint = playsPeriod.Points.FirstOrDefault(Function(p) p.PointDateLocal = logMonth)
                           If point Is Nothing Then
                              point = New NumberPlaysPoint With {.PointDateLocal = logMonth, .Caption = logMonth.ToString("MMM \'yy")}
                              playsPeriod.Points.Add(point)
                           End If
                           point.TotalPlays += result.GetTotalItemPlayCount
                     End Select
                     ' The period total adds the entry's full play count even when an hourly count
                     ' found no matching point.
                     playsPeriod.TotalPlays += result.GetTotalItemPlayCount
                  End If
               Next
            Next
            ' NumberPlaysTotal becomes Nothing when totals were not requested.
            research.NumberPlaysTotal = numberPlaysTotal
            research.NumberPlaysLast3Months = numberPlaysLast3Months
            research.NumberPlaysLast30Days = numberPlaysLast30Days
            research.NumberPlaysLast24Hours = numberPlaysLast24
            research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.Results
            RaiseEvent ResearchUpdated(Me, New MediaItemResearchChangedEventArgs With {.Research = research, .OnlyNumberPlaysUpdated = True})
         Else
            research.NumberPlaysInfoLevel = ResearchInformationLevelEnum.NoResults
         End If
      End Function

   End Class

End Namespace
