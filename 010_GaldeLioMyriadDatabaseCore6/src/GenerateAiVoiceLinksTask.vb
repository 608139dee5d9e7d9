''' <summary>
''' Generates AI voice links in one station's playout log, either for a single log item or for every
''' AI voice link item in a UTC date range. DoPrepareWorkAsync checks the parameters, stores them in
''' _Params, sets the subtitle and creates the progress tracker. DoTaskWorkAsync then opens the
''' shared playout log and passes each candidate item to GenerateAiVoiceLinkAsync. That helper moves
''' an item through script generation, audio creation and placement, and writes the item back when a
''' step flagged it for saving. Every outcome is both returned and stored in TaskResult, and the
''' status ends as Finished or Faulted.
''' </summary>
Public Class GenerateAiVoiceLinksTask
    Inherits GaldeLio.MyriadDatabaseCore6.MyriadTasks.MyriadTaskBase

    ''' <summary>
    ''' Set by DoPrepareWorkAsync or the Params setter. DoTaskWorkAsync reads it with no null check,
    ''' so one of them must run before the work starts.
    ''' </summary>
    Private _Params As GenerateAiVoiceLinksTaskParams
    ''' <summary>
    ''' Never changed in this class, so PrepareTaskIsSynchronous is always True.
    ''' </summary>
    Private _PrepareTaskIsSynchronous As Boolean = True

    Sub New()
        MyBase.New()
        Title = "Generate Voice link"
        ' DoTaskWorkAsync never checks for cancellation, so the task is marked as not cancellable.
        CanBeCancelled = False
    End Sub

    Sub New(ByVal creator As MyriadUser, database As MyriadDatabase, directory As GaldeLio.Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = "Generate Voice link"
        CanBeCancelled = False
    End Sub

#Region "GenerateAiVoiceLinksTaskParams"
    ''' <summary>
    ''' GenerateMode decides which fields matter. SingleItem uses LogReference, and DateRange uses
    ''' StartDateUtc and EndDateUtc. StationId always selects the playout log.
    ''' </summary>
    Public Class GenerateAiVoiceLinksTaskParams
        Inherits MyriadTasks.MyriadTaskParamsBase

        Public Enum GenerateModeEnum
            SingleItem
            DateRange
        End Enum

        Public GenerateMode As GenerateModeEnum

        Public StationId As Integer
        ''' <summary>
        ''' Used only in SingleItem mode. Zero or a negative value is rejected both when preparing
        ''' and when running.
        ''' </summary>
        Public LogReference As Integer
        ''' <summary>
        ''' Used only in DateRange mode. Neither date may be the default Date, and the start may
        ''' equal the end but not come after it.
        ''' </summary>
        Public StartDateUtc As Date
        Public EndDateUtc As Date


        Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets only the station and the mode. The caller must still fill in LogReference or the
        ''' dates.
        ''' </summary>
        Sub New(stationId As Integer, mode As GenerateModeEnum)
            MyBase.New()
            Me.StationId = stationId
            Me.GenerateMode = mode
        End Sub


    End Class
#End Region
#Region "Params"
    Public Overrides Property Params As MyriadTasks.MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTasks.MyriadTaskParamsBase)
            ' Assigns and raises the change notification only when nothing is stored yet or Equals
            ' reports a different value. Assigning an equal object is ignored.
            If _Params Is Nothing OrElse _Params.Equals(value) = False Then
                _Params = value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property
#End Region

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
        Get
            Return _PrepareTaskIsSynchronous
        End Get
    End Property

    ''' <summary>
    ''' Adds no properties or metrics for this task and leaves both dictionaries unchanged.
    ''' </summary>
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))

    End Sub

#Region "Do Work"
    Protected Overrides Async Function DoTaskWorkAsync() As Threading.Tasks.Task(Of Common6.BooleanResult)
        ___BRDebug.EnterMethod2()
        SetStatus(TaskStatusEnum.Running)
        Try
            ' A null log means the station was not found. In that case the task faults with a
            ' message and does not set TaskResult.
            Dim playoutLog = MyriadDatabase.GetSharedPlayoutLog(_Params.StationId, True)

            If playoutLog Is Nothing Then
                SetStatus(TaskStatusEnum.Faulted)
                Return New Common6.BooleanResult With {.FailMessage = $"Could not find station {_Params.StationId}"}
            End If

            Select Case _Params.GenerateMode
                Case GenerateAiVoiceLinksTask.GenerateAiVoiceLinksTaskParams.GenerateModeEnum.SingleItem
                    ' Single item mode
                    If _Params.LogReference <= 0 Then
                        SetStatus(TaskStatusEnum.Faulted)
                        Me.TaskResult = New MyriadLog.AiVoiceLinkResult() With {.FailMessage = "no LogReference supplied"}

                        Return New Common6.BooleanResult(Me.TaskResult)
                    End If

                    ' Reads the item with all additional info. If the reference has no item, the
                    ' task faults without calling the generator.
                    Dim item = playoutLog.ReadItem(_Params.LogReference, LogItemAdditionalInfoEnum.All)

                    If item Is Nothing Then
                        SetStatus(TaskStatusEnum.Faulted)
                        Me.TaskResult = New MyriadLog.AiVoiceLinkResult() With {.FailMessage = $"LogReference {_Params.LogReference} could not be found"}

                        Return New Common6.BooleanResult(Me.TaskResult)
                    End If
                    ' Context for the script and for placement is every display item from the hour
                    ' before to the hour after the item's sequence base time. For example, an item
                    ' based at 10:00 gets the 09:00 to 11:00 hours.
                    Dim relatedItems = Await playoutLog.ReadDisplayItemsForHoursAsync(LogItemSequence.GetSequenceBaseFromUtcDateTime(item.SequenceBaseDateTimeUtc.AddHours(-1)),
                                                                         LogItemSequence.GetSequenceBaseFromUtcDateTime(item.SequenceBaseDateTimeUtc.AddHours(1)), False, ReadDisplayItemsInfoEnum.Basic, Nothing, True)

                    Dim aiResult = Await GenerateAiVoiceLinkAsync(playoutLog, item, relatedItems)    ' items needs to be a reference type object to be updated

                    Me.TaskResult = aiResult
                    ' A failed generation faults the task, passing the result's exception if it
                    ' has one. The AiVoiceLinkResult itself is returned as the task's result.
                    If Common6.CommonMethods.IsSuccess(aiResult) = False Then
                        SetStatusWithException(TaskStatusEnum.Faulted, aiResult?.Exception)
                        Return aiResult
                    End If
                    SetStatus(TaskStatusEnum.Finished)
                    Return aiResult
                Case GenerateAiVoiceLinksTask.GenerateAiVoiceLinksTaskParams.GenerateModeEnum.DateRange
                    ' The read starts at the hour start for one hour before StartDateUtc and ends
                    ' at the last index for one hour after EndDateUtc, with no additional info.
                    ' The extra hours serve only as neighbouring context, and the filter below
                    ' drops them.
                    Dim readResult = Await playoutLog.ReadItemsAsync(MyriadLog.GetSequenceWithHourStartIndex(_Params.StartDateUtc.AddHours(-1)),
                                                                             MyriadLog.GetSequenceWithLastIndex(_Params.EndDateUtc.AddHours(1)), LogItemAdditionalInfoEnum.None, "")
                    ' Any non-empty message counts as a failure. If readResult is null, the
                    ' message is Nothing, which compares as an empty string, so this branch is
                    ' skipped.
                    If readResult?.FailOrExceptionMessage > "" Then
                        SetStatusWithException(TaskStatusEnum.Faulted, readResult?.Exception)
                        Me.TaskResult = New GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult(readResult)
                        Return New Common6.BooleanResult(readResult)
                    End If
                    Dim items = readResult?.Result?.LogItems
                    If items IsNot Nothing Then
                        ' Only AI voice link items whose sequence base time passes IsInRange for
                        ' the requested dates are kept.
                        Dim resultItems = items.Where(Function(item) IsInRange(item.SequenceBaseDateTimeUtc, _Params.StartDateUtc, _Params.EndDateUtc) AndAlso item.IsAiVoiceLink).ToList()
                        If resultItems.Any() Then
                            Dim success As Boolean = False
                            Dim errorResult As GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult = Nothing

                            For Each sequence In resultItems
                                Dim itemResult As GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult

                                ' Each link is read again with all info, because the range read
                                ' used None. A link that cannot be reread is skipped without
                                ' counting as a failure.
                                Dim item = playoutLog.ReadItem(sequence.Reference, LogItemAdditionalInfoEnum.All)
                                ' Links that are already Ready are skipped here, so they count
                                ' neither as a success nor as a failure.
                                If item IsNot Nothing AndAlso New AiVoiceLinkItem(item).Status <> AiVoiceLinkStatusEnum.Ready Then
                                    ' Every link gets the whole widened read as its related items,
                                    ' not just its own neighbours.
                                    itemResult = Await GenerateAiVoiceLinkAsync(playoutLog, item, readResult.Result.LogItems.ToList)
                                    If Common6.CommonMethods.IsSuccess(itemResult) Then
                                        success = True

                                    Else
                                        errorResult = itemResult

                                    End If
                                End If
                            Next
                            SetStatus(TaskStatusEnum.Finished)

                            ' Reports success if at least one link succeeded or if none failed,
                            ' for example when all were skipped. Only when every attempted link
                            ' failed does it report failure, carrying the last failure. Three
                            ' links with one success and two failures still give True, and the
                            ' status is Finished either way.
                            If success OrElse errorResult Is Nothing Then
                                Me.TaskResult = New GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult With {.Result = True}
                                Return New Common6.BooleanResult(True)
                            Else
                                Me.TaskResult = New GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult(errorResult)
                                Return New Common6.BooleanResult(False)
                            End If
                        End If
                        ' Reached when the filtered list is empty.
                        SetStatus(TaskStatusEnum.Finished)
                        Return New Common6.BooleanResult(True)  ' no items but no error
                    End If
                    ' empty items but no error
                    SetStatus(TaskStatusEnum.Finished)
                    Return New Common6.BooleanResult(True)
                Case Else
                    ' An unknown mode returns failure without setting the status or TaskResult.
                    Return New Common6.BooleanResult(False) With {.FailMessage = $"Unsupported generation mode"}

            End Select

        Catch ex As Exception
            ' Both TaskResult and the returned value carry the exception.
            Me.TaskResult = New Common6.BooleanResult(False, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New Common6.BooleanResult(False, ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

    ''' <summary>
    ''' Advances one link's state. Ready returns success without writing anything. Failed is reset
    ''' to PendingScriptGeneration so a retry starts again from the script. The media and placement
    ''' steps run only if the status is PendingMediaGeneration when that check is reached.
    ''' </summary>
    Private Async Function GenerateAiVoiceLinkAsync(ByVal playoutLog As MyriadLog, logItem As LogItem, relatedItems As List(Of LogItem)) As Task(Of GaldeLio.MyriadDatabaseCore6.MyriadLog.AiVoiceLinkResult)
        ___BRDebug.EnterMethod2()
        Try
            Dim aiVoiceLink = New AiVoiceLinkItem(logItem)
            If aiVoiceLink.Status = AiVoiceLinkStatusEnum.Ready Then
                ___BRDebug.Append("AI Link already ready")
                Return New MyriadLog.AiVoiceLinkResult() With {.Result = True}
            End If

            If aiVoiceLink.Status = AiVoiceLinkStatusEnum.Failed Then
                aiVoiceLink.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration
            End If
            If aiVoiceLink.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration Then
                Dim scriptProgress = New Common6.ProgressItem($"Generating AI Script ({logItem.EstimatedStartDateTimeUtc.ToLocalTime().ToString("g")})")
                Progress?.AddAction(scriptProgress)

                Dim scriptResult = Await playoutLog.GenerateAiVoiceLinkScriptAsync(logItem, aiVoiceLink, relatedItems, aiVoiceLink.HasSections(), True, aiVoiceLink.Params.UseGptScript, MyriadLog.GenerateAiVoiceLinkScriptReason.CLUtility, Progress)

                ' Result is tested as a nullable Boolean, so a null scriptResult counts as
                ' failure. A script failure returns at once, before any write.
                If scriptResult?.Result Then
                    logItem.SaveNeeded = True
                    scriptProgress.Progress = 100
                    scriptProgress.Success = Common6.ProgressItem.SuccessEnum.Succeeded
                Else
                    scriptProgress.Success = Common6.ProgressItem.SuccessEnum.Failed
                    ___BRDebug.Append2(___BRDebug.DebugMode, $"Failed to generate script: {scriptResult?.FailOrExceptionMessage}")
                    Return New MyriadLog.AiVoiceLinkResult(scriptResult)
                End If
            End If

            ' Starts as a failure. If the media branch below is skipped, the method returns False
            ' even when a script was just made and saved.
            Dim result = New MyriadLog.AiVoiceLinkResult(False, logItem)

            If aiVoiceLink.Status = AiVoiceLinkStatusEnum.PendingMediaGeneration Then
                Dim generateMediaProgress = New Common6.ProgressItem($"Creating audio ({logItem.EstimatedStartDateTimeUtc.ToLocalTime().ToString("g")})")

                Progress?.AddAction(generateMediaProgress)

                Dim mediaResult = Await playoutLog.GenerateAiVoiceLinkMediaAsync(logItem, aiVoiceLink, Progress)

                ' Media success means Result is not null. The progress item is updated only when a
                ' tracker exists.
                If mediaResult?.Result IsNot Nothing Then
                    logItem.SaveNeeded = True
                    If Progress IsNot Nothing Then
                        generateMediaProgress.Progress = 100
                        generateMediaProgress.Success = Common6.ProgressItem.SuccessEnum.Succeeded
                    End If
                Else
                    If Progress IsNot Nothing Then
                        generateMediaProgress.Success = Common6.ProgressItem.SuccessEnum.Failed
                    End If
                    ___BRDebug.Append2(___BRDebug.DebugMode, $"Failed to generate media: {mediaResult?.FailOrExceptionMessage}")
                    Return New MyriadLog.AiVoiceLinkResult(mediaResult)
                End If

                Dim placeProgress = New Common6.ProgressItem("Placing item")

                Progress?.AddAction(placeProgress)

                ' Placement runs synchronously, using the same related items as the script step.
                Dim placeResult = playoutLog.AutoPlaceAiVoiceLink(logItem, aiVoiceLink, relatedItems)
                If placeResult?.Result Then
                    logItem.SaveNeeded = True
                    If Progress IsNot Nothing Then
                        Progress.CurrentActionProgress = 100
                        Progress.CurrentActionSuccess = Common6.ProgressItem.SuccessEnum.Succeeded
                    End If
                    result.Result = True
                    ' On success the returned result keeps the original log item and takes the
                    ' changed items from placement.
                    result.ChangedItems = placeResult.ChangedItems  ' copy items list since the item passed to us is the one we want returned to the caller
                Else
                    If Progress IsNot Nothing Then
                        Progress.CurrentActionSuccess = Common6.ProgressItem.SuccessEnum.Failed
                    End If
                    ___BRDebug.Append2(___BRDebug.DebugMode, $"Failed to place Ai Voice Link: {placeResult?.FailOrExceptionMessage}")
                    ' The script and audio already made are written below, so a retry does not
                    ' make them again.
                    result = New MyriadLog.AiVoiceLinkResult(placeResult)
                End If
            End If
            ' SaveNeeded is set by whichever step succeeded. Every failure but the placement's
            ' returns before this point, so when the audio step fails, a script made in the same
            ' call is not written.
            If logItem.SaveNeeded Then
                ' Copies the link's updated state back into the log item before it is written.
                aiVoiceLink.SetIntoLogItem(logItem)
                playoutLog.WriteItem(logItem, True, True) ' after the scheduler processing has been completed
            End If
            Return result
        Catch ex As Exception
            ' The log item is not written when an exception occurs. The error message and
            ' exception are returned to the caller.
            Dim msg = ___BRDebug.ReportError($"generating the3 AI Voice Link", ex, True)
            Return New MyriadLog.AiVoiceLinkResult(msg, ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try
    End Function
#End Region

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTasks.MyriadTaskParamsBase) As Threading.Tasks.Task(Of Common6.BooleanResult)
        ___BRDebug.EnterMethod2()
        ' Awaiting an already completed task lets this Async function run its body synchronously,
        ' in line with PrepareTaskIsSynchronous.
        Await Threading.Tasks.Task.CompletedTask
        Try
            _Params = EnsureParamsValid(Of GenerateAiVoiceLinksTaskParams)(params)

            ' A mode outside the two listed passes here unchecked and is rejected only by
            ' DoTaskWorkAsync.
            Select Case _Params.GenerateMode
                Case GenerateAiVoiceLinksTask.GenerateAiVoiceLinksTaskParams.GenerateModeEnum.SingleItem
                    ' Single item mode
                    If _Params.LogReference <= 0 Then
                        Return New Common6.BooleanResult(False) With {.FailMessage = "No Log reference specified"}
                    End If
                    SubTitle = "Single log item"
                Case GenerateAiVoiceLinksTask.GenerateAiVoiceLinksTaskParams.GenerateModeEnum.DateRange
                    ' An unset Date equals Nothing, which catches a missing start or end. A start
                    ' equal to the end is allowed.
                    If _Params.StartDateUtc = Nothing OrElse _Params.EndDateUtc = Nothing OrElse _Params.StartDateUtc > _Params.EndDateUtc Then
                        Return New Common6.BooleanResult(False) With {.FailMessage = "Invalid date range specified"}
                    End If
                    SubTitle = $"All Links from {_Params.StartDateUtc.ToLocalTime().ToString("g")} to {_Params.EndDateUtc.ToLocalTime().ToString("g")} "

            End Select

            ' The database is checked only after the parameters, so bad parameters are reported
            ' first.
            If MyriadDatabase Is Nothing Then
                Return New Common6.BooleanResult(False) With {.FailMessage = "No Myriad database object"}
            End If

            ' A new tracker is made on each prepare, and GenerateAiVoiceLinkAsync adds its
            ' progress actions to it.
            Progress = New MyriadMediaEngineCore6.ProgressClassTracker()
            SetStatus(TaskStatusEnum.Prepared)
            Return Common6.BooleanResult.TrueResult
        Catch ex As Exception
            ' An exception while preparing faults the task and returns the exception as the
            ' result.
            SetStatus(TaskStatusEnum.Faulted)
            Return New Common6.BooleanResult(ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try
    End Function

End Class
