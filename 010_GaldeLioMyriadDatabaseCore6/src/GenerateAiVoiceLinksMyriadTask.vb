' Generates AI voice links in a station's shared playout log, either for one item given by its log
' reference or for every AI voice link item in a UTC date range. DoPrepareWorkAsync checks the
' parameters for the chosen mode, sets a subtitle and creates the progress tracker.
' DoTaskWorkAsync then uses the parameters held in _Params to read the log and hand each item that
' is not Ready to GenerateAiVoiceLinkAsync. That helper moves the item through script generation,
' audio generation and placement, sets failure codes and writes the item back. Task status and
' TaskResult are set along each path so the caller can read the outcome.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json

Public Class GenerateAiVoiceLinksMyriadTask
    Inherits MyriadTaskBase

    ''' <summary>
    ''' Typed copy of the parameters, set by the Params setter or by DoPrepareWorkAsync and read by
    ''' both work methods.
    ''' </summary>
    Private _Params As GenerateAiVoiceLinksTaskParams


    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        Title = My.Resources.TaskResources.GenerateVoiceLinkText
        CanBeCancelled = False
    End Sub

    ''' <summary>
    ''' Both constructors set the same title and mark the task as not cancellable, and the per-item
    ''' loop in DoTaskWorkAsync never checks for cancellation.
    ''' </summary>
    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = My.Resources.TaskResources.GenerateVoiceLinkText
        CanBeCancelled = False
    End Sub

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set
            ' The parameters are replaced only when none are held yet or the new value differs, so
            ' the change notice fires only on a real change. DirectCast throws if a parameter
            ' object of another type is assigned.
            If _Params Is Nothing OrElse Not _Params.Equals(Value) Then
                _Params = DirectCast(Value, GenerateAiVoiceLinksTaskParams)
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))

    End Sub

    Public Class GenerateAiVoiceLinksTaskParams
        Inherits MyriadTaskParamsWithDatesBase

        ''' <summary>
        ''' SingleItem works from LogReference, and DateRange works from StartDateUtc and
        ''' EndDateUtc.
        ''' </summary>
        Public Enum GenerateModeEnum
            SingleItem
            DateRange
            ' The scheduled task's name: it creates the links over its range of the log.
            Create = DateRange
        End Enum

        Public GenerateMode As GenerateModeEnum
        Public LogReference As Integer
        Private _StationId As Integer
        ''' <summary>
        ''' With IgnoreAndPopulate an unset date (Date.MinValue) is left out of the JSON, and a
        ''' missing one reads back as Date.MinValue, which DoPrepareWorkAsync treats as not
        ''' supplied.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public StartDateUtc As Date
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public EndDateUtc As Date


        Public Sub New()
        End Sub

        Public Sub New(stationId As Integer, mode As GenerateModeEnum)
            Me.StationId = stationId
            Me.GenerateMode = mode
        End Sub

        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set
                ' As with Params, the notice is raised only when the id actually changes.
                If Not _StationId.Equals(Value) Then
                    _StationId = Value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

    End Class

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        ' Nothing below awaits real work, so this await of a completed task lets the method be
        ' Async while its body still runs straight through.
        Await Task.CompletedTask
        Try
            _Params = EnsureParamsValid(Of GenerateAiVoiceLinksTaskParams)(params)

            Select Case _Params.GenerateMode
                Case GenerateAiVoiceLinksTaskParams.GenerateModeEnum.SingleItem
                    ' A reference of zero or below counts as missing.
                    If _Params.LogReference <= 0 Then
                        Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoLogReferenceSpecifiedText}
                    End If
                    SubTitle = My.Resources.TaskResources.SingleLogItemText


                Case GenerateAiVoiceLinksTaskParams.GenerateModeEnum.DateRange
                    ' The range fails when either end is unset or the start is after the end.
                    ' Equal ends pass, so 10:00 to 10:00 is accepted.
                    If _Params.StartDateUtc = Date.MinValue OrElse _Params.EndDateUtc = Date.MinValue OrElse _Params.StartDateUtc > _Params.EndDateUtc Then
                        Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.InvalidDateRangeSpecifiedText}
                    End If
                    ' Both ends are shown in local time in the short general format, so on a
                    ' machine at UTC+1 a start of 10:00 UTC shows as 11:00.
                    SubTitle = String.Format(My.Resources.TaskResources.AllLinksFrom0To1Text, _Params.StartDateUtc.ToLocalTime.ToString("g"), _Params.EndDateUtc.ToLocalTime.ToString("g"))
            End Select

            ' The database is checked after the parameters, so a parameter error is reported ahead
            ' of a missing database.
            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If
            ' A new tracker is made on each preparation. The generation helpers add their progress
            ' items to it through null-checked calls.
            Me.Progress = New MyriadMediaEngineCore6.ProgressClassTracker

            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult

        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try
    End Function


    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        SetStatus(TaskStatusEnum.Running)
        Try
            ' If the station has no log, the run faults and the message carries the station id.
            Dim log As MyriadLog = MyriadDatabase.GetSharedPlayoutLog(_Params.StationId, True)
            If log Is Nothing Then
                SetStatus(TaskStatusEnum.Faulted)
                Return New BooleanResult With {.FailMessage = String.Format(My.Resources.TaskResources.CouldNotFindStation0Text, _Params.StationId)}
            End If


            Select Case _Params.GenerateMode
                Case GenerateAiVoiceLinksTaskParams.GenerateModeEnum.DateRange
                    ' The read is padded by an hour on each side, so a range of 10:00 to 12:00
                    ' reads from the start of the 09:00 hour through the last item near 13:00. The
                    ' padded items are then passed as related items for script generation and
                    ' placement.
                    Dim rir As ObjectResult(Of ILog.ReadItemsResult) = Await log.ReadItemsAsync(MyriadLog.GetSequenceWithHourStartIndex(_Params.StartDateUtc.AddHours(-1)), MyriadLog.GetSequenceWithLastIndex(_Params.EndDateUtc.AddHours(1)), LogItemAdditionalInfoEnum.None, "")
                    ' In Visual Basic a Nothing string compares equal to an empty one, so only a
                    ' non-empty failure or exception message counts as failure here.
                    If rir?.FailOrExceptionMessage > "" Then
                        SetStatusWithException(TaskStatusEnum.Faulted, rir?.Exception)
                        TaskResult = New MyriadLog.AiVoiceLinkResult(rir)
                        Return New BooleanResult(rir)
                    End If
                    If rir?.Result?.LogItems IsNot Nothing Then
                        ' Only items whose sequence base time is within the requested range and
                        ' that are AI voice links are processed. The padding items are used only
                        ' as context.
                        Dim windowItems As List(Of LogItem) = rir.Result.LogItems.Where(Function(item) ModGeneral.IsInRange(item.SequenceBaseDateTimeUtc, _Params.StartDateUtc, _Params.EndDateUtc) AndAlso item.IsAiVoiceLink).ToList
                        If windowItems.Any Then
                            Dim result As BooleanResult = Nothing
                            Dim didGenerate As Boolean
                            For Each windowItem In windowItems
                                ' The bulk read asked for no additional info, so each item is read
                                ' again with all info before its link state is examined.
                                Dim li As LogItem = log.ReadItem(windowItem.Reference, LogItemAdditionalInfoEnum.All)
                                If li IsNot Nothing Then
                                    Dim avli As New AiVoiceLinkItem(li)
                                    If avli.Status <> AiVoiceLinkStatusEnum.Ready Then
                                        ' Every item gets a fresh copy of the whole padded list as
                                        ' its related items.
                                        Dim res As MyriadLog.AiVoiceLinkResult = Await GenerateAiVoiceLinkAsync(log, li, rir.Result.LogItems.ToList)
                                        If CommonMethods.IsSuccess(res) Then
                                            didGenerate = True
                                        Else
                                            ' Only the most recent failure is kept, and it is
                                            ' reported only when no item succeeded.
                                            result = res
                                        End If
                                    End If
                                End If
                            Next
                            SetStatus(TaskStatusEnum.Finished)
                            ' One successful item makes the whole run succeed, and so does a run
                            ' in which nothing failed, such as one where every matching item was
                            ' already Ready.
                            If didGenerate OrElse result Is Nothing Then
                                TaskResult = New MyriadLog.AiVoiceLinkResult With {.Result = True}
                                Return New BooleanResult(True)
                            Else
                                TaskResult = New MyriadLog.AiVoiceLinkResult(result)
                                Return New BooleanResult(False)
                            End If
                        End If
                        ' The range held no AI voice link items, so the run finishes successfully
                        ' without setting TaskResult.
                        SetStatus(TaskStatusEnum.Finished)
                        Return New BooleanResult(True)
                    End If
                    ' The read returned no items at all, and this is also treated as success.
                    SetStatus(TaskStatusEnum.Finished)
                    Return New BooleanResult(True)
                Case GenerateAiVoiceLinksTaskParams.GenerateModeEnum.SingleItem
                    ' The reference is checked again here because this method reads _Params
                    ' directly.
                    If _Params.LogReference <= 0 Then
                        SetStatus(TaskStatusEnum.Faulted)
                        TaskResult = New MyriadLog.AiVoiceLinkResult With {.FailMessage = My.Resources.TaskResources.NoLogreferenceSuppliedText}
                        Return New BooleanResult(TaskResult)
                    End If
                    Dim li As LogItem = log.ReadItem(_Params.LogReference, LogItemAdditionalInfoEnum.All)
                    If li Is Nothing Then
                        SetStatus(TaskStatusEnum.Faulted)
                        TaskResult = New MyriadLog.AiVoiceLinkResult With {.FailMessage = String.Format(My.Resources.TaskResources.Logreference0CouldNotBeFoundText, _Params.LogReference)}
                        Return New BooleanResult(TaskResult)
                    Else
                        ' Context for the single item is the display items from an hour before to
                        ' an hour after its sequence base time.
                        Dim relatedItems As List(Of LogItem) = Await log.ReadDisplayItemsForHoursAsync(LogItemSequence.GetSequenceBaseFromUtcDateTime(li.SequenceBaseDateTimeUtc.AddHours(-1)), LogItemSequence.GetSequenceBaseFromUtcDateTime(li.SequenceBaseDateTimeUtc.AddHours(1)), False, ReadDisplayItemsInfoEnum.Basic, Nothing, True)
                        Dim res As MyriadLog.AiVoiceLinkResult = Await GenerateAiVoiceLinkAsync(log, li, relatedItems)
                        TaskResult = res
                        ' On failure the task is faulted with the result's exception, and the same
                        ' result is still returned to the caller.
                        If Not CommonMethods.IsSuccess(res) Then
                            SetStatusWithException(TaskStatusEnum.Faulted, res?.Exception)
                            Return res
                        End If
                        SetStatus(TaskStatusEnum.Finished)
                        Return res
                    End If
                Case Else
                    ' Any other mode value ends with a failure message and no change of status.
                    Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.UnsupportedGenerationModeText}
            End Select

        Catch ex As Exception
            ' TaskResult is a plain BooleanResult here, not an AiVoiceLinkResult as on the other
            ' paths.
            TaskResult = New BooleanResult(False, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New BooleanResult(False, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs the pending steps in order: script, then audio, then placement. It returns on the first
    ''' failed step. The item is written when at least one step succeeded and none failed, or when
    ''' only the placement failed.
    ''' </summary>
    Private Async Function GenerateAiVoiceLinkAsync(playoutLog As MyriadLog, logItem As LogItem, relatedItems As List(Of LogItem)) As Task(Of MyriadLog.AiVoiceLinkResult)


        Try
            Dim ai As New AiVoiceLinkItem(logItem)
            ' Ready links are left untouched and reported as success.
            If ai.Status = AiVoiceLinkStatusEnum.Ready Then
                Debug.Append("AI Link already ready")
                Return New MyriadLog.AiVoiceLinkResult With {.Result = True}
            End If
            ' A failed link starts again from script generation.
            If ai.Status = AiVoiceLinkStatusEnum.Failed Then
                ai.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration
            End If

            If ai.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration Then
                Dim pi As New ProgressItem(String.Format(My.Resources.TaskResources.GeneratingAiScript0Text, logItem.EstimatedStartDateTimeUtc.ToLocalTime.ToString("g")))
                Progress?.AddAction(pi)
                Dim scriptresult As BooleanResult = Await playoutLog.GenerateAiVoiceLinkScriptAsync(logItem, ai, relatedItems, ai.HasSections(), True, ai.Params.UseGptScript, MyriadLog.GenerateAiVoiceLinkScriptReason.CLUtility, Progress)

                ' A successful script marks the item for saving and clears its failure code. A
                ' failed script sets the script failure code in the log and returns without
                ' writing the item.
                If scriptresult?.Result Then
                    logItem.SaveNeeded = True
                    logItem.FailureCode = LogItemFailureCodeFlags.None
                    pi.Progress = 100
                    pi.Success = ProgressItem.SuccessEnum.Successful
                Else
                    pi.Success = ProgressItem.SuccessEnum.Error
                    Await playoutLog.SetItemFailureCodeAsync(logItem.ItemSequence, LogItemFailureCodeFlags.AiScriptGenerationFailed)
                    Debug.Append($"Failed to generate script: {scriptresult?.FailOrExceptionMessage}")
                    Return New MyriadLog.AiVoiceLinkResult(scriptresult)
                End If
            End If

            ' The result stays False unless placement succeeds. If the status is not
            ' PendingMediaGeneration at this point, whatever the script step left it as, the item
            ' may still be written below, but the returned result is False.
            Dim result As New MyriadLog.AiVoiceLinkResult(False, logItem)
            If ai.Status = AiVoiceLinkStatusEnum.PendingMediaGeneration Then
                Dim pi As New ProgressItem(String.Format(My.Resources.TaskResources.CreatingAudio0Text, logItem.EstimatedStartDateTimeUtc.ToLocalTime.ToString("g")))
                Progress?.AddAction(pi)
                Dim vlresult As ObjectResult(Of MyriadMediaEngineCore6.MediaItem) = Await playoutLog.GenerateAiVoiceLinkMediaAsync(logItem, ai, Progress)
                ' Success is judged by whether a media item came back, not by a flag.
                If vlresult?.Result IsNot Nothing Then
                    logItem.SaveNeeded = True
                    logItem.FailureCode = LogItemFailureCodeFlags.None
                    If Progress IsNot Nothing Then
                        pi.Progress = 100
                        pi.Success = ProgressItem.SuccessEnum.Successful
                    End If

                Else
                    If Progress IsNot Nothing Then
                        pi.Success = ProgressItem.SuccessEnum.Error
                    End If
                    ' A failed audio step sets the media failure code and returns before
                    ' placement, and the item is not written.
                    Await playoutLog.SetItemFailureCodeAsync(logItem.ItemSequence, LogItemFailureCodeFlags.AiMediaGenerationFailed)
                    Debug.Append($"Failed to generate media: {vlresult?.FailOrExceptionMessage}")
                    Return New MyriadLog.AiVoiceLinkResult(vlresult)
                End If
                'Place the item in the log
                Dim placeProgress As New ProgressItem(My.Resources.TaskResources.PlacingItemText)
                Progress?.AddAction(placeProgress)
                ' Placement is synchronous and uses the same related items as the script step.
                Dim PlaceResult As MyriadLog.AiVoiceLinkResult = playoutLog.AutoPlaceAiVoiceLink(logItem, ai, relatedItems)
                ' The outcome of placement is reported through the tracker's current action rather
                ' than through placeProgress itself.
                If PlaceResult?.Result Then
                    logItem.SaveNeeded = True
                    If Progress IsNot Nothing Then
                        Progress.CurrentActionProgress = 100
                        Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Successful
                    End If

                    result.Result = True
                    ' The items that placement changed are passed back to the caller through the
                    ' result.
                    result.ChangedItems = PlaceResult.ChangedItems
                Else
                    If Progress IsNot Nothing Then
                        Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Error
                    End If
                    Debug.Append($"Failed to place Ai Voice Link: {PlaceResult?.FailOrExceptionMessage}")
                    ' The script and audio already made are kept, so a retry does not make them
                    ' again, and the item is marked as failed.
                    ai.SetIntoLogItem(logItem)
                    playoutLog.WriteItem(logItem, True, True)
                    ' A failed placement records the same failure code as a failed audio step.
                    Await playoutLog.SetItemFailureCodeAsync(logItem.ItemSequence, LogItemFailureCodeFlags.AiMediaGenerationFailed)
                    Return New MyriadLog.AiVoiceLinkResult(PlaceResult)
                End If
            End If
            ' The link state in ai is copied into the item before it is written, so the status
            ' reached by the steps above is saved with it.
            If logItem.SaveNeeded Then
                ai.SetIntoLogItem(logItem)
                playoutLog.WriteItem(logItem, True, True)
            End If

            Return result
        Catch ex As Exception
            ' Any exception is reported and wrapped in a failed result, so a thrown error in one
            ' item does not end the date-range loop.
            Dim rep As String = Debug.ReportError("generating the3 AI Voice Link", ex, True)
            Return New MyriadLog.AiVoiceLinkResult(rep, ex)
        End Try

    End Function


End Class
