' Watches a set of media items and sends a notification for each one that is missing or has not
' been modified within a configured warning period. WatchMediaTaskParams holds the id text and the
' warning period: ParseMediaIds turns the text into single ids and inclusive ranges, and
' GetWarningDuration turns unit and value into a TimeSpan. DoPrepareWorkAsync, or the Params
' setter, must store the parameters in _Params before DoTaskWorkAsync runs, because that method
' reads them without a null check. DoTaskWorkAsync reads last-modified dates, adds placeholder
' entries for ids the database did not return, and sends one notification per stale or missing
' item, stopping at the first read or send failure.
Imports GaldeLio.Common6

Namespace MyriadTasks
Public Class WatchMediaMyriadTask

    Inherits MyriadTaskBase

    ''' <summary>
    ''' Unit that GetWarningDuration applies to WarningValue.
    ''' </summary>
    Public Enum TimeUnitEnum
        Minutes
        Hours
        Days
    End Enum

    ''' <summary>
    ''' Settings for one watch run: the raw id text and the warning period after which an unmodified
    ''' item is reported.
    ''' </summary>
    Public Class WatchMediaTaskParams

        Inherits MyriadTaskParamsBase

        ''' <summary>
        ''' Parse this text into a list of Media Ids.
        ''' </summary>
        Public Function ParseMediaIds(throwOnError As Boolean) As List(Of (MediaIdStart As Integer, MediaIdEnd As Integer))

            ' Each entry becomes (start, end) for a range or (id, 0) for a single id. For example,
            ' "10, 20-22" gives [(10, 0), (20, 22)].
            Dim result As List(Of (MediaIdStart As Integer, MediaIdEnd As Integer))

            If String.IsNullOrWhiteSpace(MediaIdsText) Then
                If throwOnError Then
                    Throw New ArgumentException(My.Resources.TaskResources.YouMustEnter1OrMoreMediaIdsText)
                Else
                    result = Nothing
                End If
            Else
                result = New List(Of (Integer, Integer))

                ' With CRLF line breaks, an empty entry falls between the CR and the LF. The
                ' filter below drops it, along with blanks from doubled separators.
                Dim mediaIds = MediaIdsText.Split({","c, ";"c, ControlChars.Cr, ControlChars.Cr, ControlChars.Lf})

                For Each mediaId In mediaIds.Where(Function(i) Not String.IsNullOrWhiteSpace(i))
                    ' Any hyphen marks a range, so a negative single id such as "-5" is read as a
                    ' range with an empty start and fails to parse.
                    If mediaId.IndexOf("-", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        Dim parts = mediaId.Split("-")
                        Dim startId As Integer
                        Dim endId As Integer
                        ' Integer.TryParse with default styles accepts spaces around each end, so
                        ' " 20 - 22 " parses as (20, 22).
                        If Integer.TryParse(parts(0), startId) AndAlso
                           Integer.TryParse(parts(1), endId) Then
                            ' A start equal to the end is accepted and gives a one-id range. When
                            ' not throwing, a reversed range is dropped without notice.
                            If startId > endId Then
                                If throwOnError Then
                                    Throw New ArgumentException(String.Format(My.Resources.TaskResources.Value0CouldNotConvertedToMediaIdRangeStartCannotBeHigherThanEndText, mediaId))
                                End If
                            Else
                                result.Add((startId, endId))
                            End If
                        Else
                            If throwOnError Then
                                Throw New ArgumentException(String.Format(My.Resources.TaskResources.Value0CouldNotConvertedToMediaIdRangeText, mediaId))
                            End If
                        End If
                    Else
                        Dim id As Integer
                        If Integer.TryParse(mediaId, id) Then
                            ' An end of 0 is what marks a single id. DoTaskWorkAsync splits the
                            ' list on exactly this value, so "0-0" is also treated as the single
                            ' id 0.
                            result.Add((id, 0))
                        Else
                            If throwOnError Then
                                Throw New ArgumentException(String.Format(My.Resources.TaskResources.Value0CouldNotConvertedToMediaIdText, mediaId))
                            End If
                        End If
                    End If
                Next
            End If

            ' Nothing is returned only for blank text when not throwing. Otherwise the list may
            ' still be empty, for example ",,;" or text where every entry is invalid and
            ' throwOnError is False.
            Return result
        End Function

        Private _MediaIdsText As String

        Public Property MediaIdsText As String
            Get
                Return _MediaIdsText
            End Get
            Set(value As String)
                ' While the stored text is Nothing, every assignment, including Nothing, raises
                ' the change notification. After that, only a different value does.
                If _MediaIdsText Is Nothing OrElse Not _MediaIdsText.Equals(value) Then
                    _MediaIdsText = value
                    NotifyPropertyChanged("MediaIdsText")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The default warning period is 1 hour, given by this unit together with WarningValue's
        ''' default of 1.
        ''' </summary>
        Private _WarningUnit As TimeUnitEnum = TimeUnitEnum.Hours

        Public Property WarningUnit As TimeUnitEnum
            Get
                Return _WarningUnit
            End Get
            Set(value As TimeUnitEnum)
                If Not _WarningUnit.Equals(value) Then
                    _WarningUnit = value
                    NotifyPropertyChanged("WarningUnit")
                End If
            End Set
        End Property

        Private _WarningValue As Integer = 1

        Public Property WarningValue As Integer
            Get
                Return _WarningValue
            End Get
            Set(value As Integer)
                If Not _WarningValue.Equals(value) Then
                    _WarningValue = value
                    NotifyPropertyChanged("WarningValue")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Converts the pair into a TimeSpan; for example, Days with a value of 2 gives 48 hours.
        ''' The 15-minute fallback is reached only when WarningUnit holds a number outside the enum.
        ''' </summary>
        Public Function GetWarningDuration() As TimeSpan
            Select Case WarningUnit
                Case TimeUnitEnum.Minutes
                    Return TimeSpan.FromMinutes(WarningValue)
                Case TimeUnitEnum.Hours
                    Return TimeSpan.FromHours(WarningValue)
                Case TimeUnitEnum.Days
                    Return TimeSpan.FromDays(WarningValue)
                Case Else
                    Return TimeSpan.FromMinutes(15)
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Typed copy of the parameters, shared by PopulateMetrics and DoTaskWorkAsync.
    ''' </summary>
    Private _Params As WatchMediaTaskParams

    Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)

        MyBase.New(creator, database, directory)

        Me.Title = My.Resources.TaskResources.WatchMediaText

        ' The run has no cancellation points, so the task is marked as not cancellable.
        Me.CanBeCancelled = False

    End Sub

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' The assigned base-typed value is stored in the WatchMediaTaskParams field, so it is
            ' expected to be of that type.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports the number of parsed entries and the warning period in seconds. A range counts as
    ''' one entry, so "10, 20-22" with the default period gives 2 and 3600. Invalid text is counted
    ''' without throwing.
    ''' </summary>
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        If _Params IsNot Nothing Then
            Dim ids = _Params.ParseMediaIds(throwOnError:=False)
            Dim warningDuration = _Params.GetWarningDuration()
            metrics("numberMediaIds") = If(ids Is Nothing, 0, ids.Count)
            metrics("warningDuration") = warningDuration.TotalSeconds
        End If
    End Sub

    ''' <summary>
    ''' Validates and stores the parameters, then marks the task Prepared. Any failure is returned
    ''' as a BooleanResult built from the exception rather than thrown.
    ''' </summary>
    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        Try
            _Params = EnsureParamsValid(Of WatchMediaTaskParams)(params)
            ' Awaiting a completed task only lets this method stay Async; nothing runs
            ' asynchronously here.
            Await Task.CompletedTask
            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult

        Catch ex As Exception
            TaskResult = New BooleanResult(ex)
            Return TaskResult
        End Try
    End Function

    ''' <summary>
    ''' Each early stop uses Exit Try, which jumps past End Try, so ExitMethod always runs and
    ''' TaskResult is always set before it is returned.
    ''' </summary>
    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Const DebugMethod As Boolean = True
        EnterMethod("DoTaskWorkAsync")
        SetStatus(TaskStatusEnum.Running)
        Try
            ' Parsing with throwOnError True throws on blank or invalid text, which the Catch
            ' below turns into a Faulted status. The result is therefore never Nothing here.
            Dim mediaIdRanges = _Params.ParseMediaIds(throwOnError:=True)
            If Not mediaIdRanges.Any Then
                TaskResult = New BooleanResult(False, My.Resources.DatabaseResources.NoMediaIdsSpecifiedText)
                SetStatus(TaskStatusEnum.Faulted)
                Exit Try
            End If

            Dim results As New List(Of MediaItemsModifiedSinceResult)

            ' Splits on the end-of-0 marker that ParseMediaIds uses: single ids are read in one
            ' batch, and each range is read separately below.
            Dim mediaIdNoRanges = mediaIdRanges.
                Where(Function(m) m.MediaIdEnd = 0).
                Select(Function(m) m.MediaIdStart).
                ToList()
            Dim mediaIdOnlyRanges = mediaIdRanges.
                Where(Function(m) m.MediaIdEnd > 0).
                Select(Function(m) m).
                ToList()
            If ModGeneral.HasItems(mediaIdNoRanges) Then
                ' A failure message from either read stops the whole run through
                ' FailReadingModifiedDates before any notification is sent.
                Dim getIdsResult = Await MyriadDatabase.Media.ReadItemsModifiedAsync(mediaIdNoRanges.ToList())
                If Not String.IsNullOrWhiteSpace(getIdsResult.FailOrExceptionMessage) Then
                    FailReadingModifiedDates(getIdsResult.FailOrExceptionMessage)
                    Exit Try
                End If

                If getIdsResult IsNot Nothing AndAlso getIdsResult.Result IsNot Nothing AndAlso ModGeneral.HasItems(getIdsResult.Result) Then
                    results.AddRange(getIdsResult.Result)
                End If
            End If

            ' Despite its name, this list collects the requested ids that the database did not
            ' return. These are later reported as missing.
            Dim foundIds As New List(Of Integer)
            ' At this point, results holds only the single-id reads, so the check compares like
            ' with like.
            foundIds.AddRange(mediaIdNoRanges.Where(Function(m) Not results.Any(Function(i) i.MediaId = m)).ToList())

            For Each idRange In mediaIdOnlyRanges
                'Read the range
                Dim readRangeResult = Await MyriadDatabase.Media.ReadItemsModifiedByRangeAsync(idRange.MediaIdStart, idRange.MediaIdEnd)
                If Not String.IsNullOrWhiteSpace(readRangeResult.FailOrExceptionMessage) Then
                    FailReadingModifiedDates(readRangeResult.FailOrExceptionMessage)
                    Exit Try
                End If
                If readRangeResult.Result IsNot Nothing Then
                    results.AddRange(readRangeResult.Result)
                    ' Every id from start to end inclusive is checked against the items returned
                    ' for this range. For example, for range 20-22, if only 20 and 22 come back,
                    ' 21 is added as missing. When the range read returns no list, none of its ids
                    ' are treated as missing.
                    Dim newFoundIds = Enumerable.Range(start:=idRange.MediaIdStart,
                                                       count:=idRange.MediaIdEnd - idRange.MediaIdStart + 1).
                        Where(Function(m) Not readRangeResult.Result.Any(Function(i) i.MediaId = m)).
                        ToList()

                    If newFoundIds.Any Then
                        foundIds.AddRange(newFoundIds)
                    End If

                End If

            Next

            'Add the media not in the results as missing
            Dim checkWarningDuration = _Params.GetWarningDuration()

            For Each missingId In foundIds
                ' Placeholder entries carry the deleted/not-provisioned flag, so the loop below
                ' reports them as missing rather than stale.
                Dim warningItem As New MediaItemsModifiedSinceResult With {
                    .MediaId = missingId,
                    .LastModifiedUtc = Date.MinValue,
                    .ItemStatus = MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.DeletedOrNotProvisioned
                }
                results.Add(warningItem)
            Next
            ' Sorting by MediaId makes notifications go out in id order, whether an item came from
            ' a single id, a range or a placeholder.
            results = results.OrderBy(Function(result) result.MediaId).ToList()

            For Each missingMedia In results
                ' Items the database itself flags as deleted or not provisioned are treated like
                ' placeholders, and their dates are reset too.
                If missingMedia.ItemStatus.HasFlag(MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.DeletedOrNotProvisioned) Then
                    missingMedia.LastModifiedUtc = Date.MinValue
                Else
                    ' An item is stale once its last modification plus the warning period has
                    ' passed. For example, modified at 09:00 UTC with a 1-hour period, it is
                    ' skipped until 10:00 and reported at 10:30.
                    Dim cutOff = missingMedia.LastModifiedUtc + checkWarningDuration
                    If cutOff >= Date.UtcNow Then
                        Continue For
                    End If
                End If

                ' Read only to fetch the item title for the messages. The null-conditional use
                ' below leaves the title empty when no status comes back.
                Dim readItemStatusResult = Await MyriadDatabase.Media.ReadItemStatusAsync(missingMedia.MediaId, True)

                Dim notifychannelParams As New Notifications.NotificationParams

                If missingMedia.ItemStatus.HasFlag(MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.DeletedOrNotProvisioned) Then
                    notifychannelParams.Title = String.Format(My.Resources.TaskResources.Media01MissingText,
                                                              missingMedia.MediaId.ToInvariantString(),
                                                              readItemStatusResult?.ItemTitle)
                    notifychannelParams.SimpleText = $"{String.Format(My.Resources.TaskResources.MediaId0MissingDeletedText,
                                                                      missingMedia.MediaId.ToInvariantString)}" & vbCrLf
                Else
                    notifychannelParams.Title = String.Format(My.Resources.TaskResources.Media01HasNotBeenUpdatedText,
                                                              missingMedia.MediaId.ToInvariantString(),
                                                              readItemStatusResult?.ItemTitle)
                    notifychannelParams.SimpleText =
                        $"{String.Format(My.Resources.TaskResources.MediaId01HasNotBeenUpdatedSince2Text,
                                         missingMedia.MediaId.ToInvariantString(),
                                         readItemStatusResult?.ItemTitle,
                                         missingMedia.LastModifiedUtc.ToLocalTime.RoundUpToSecond)}" & vbCrLf &
                        $"{String.Format(My.Resources.TaskResources.TimeSinceItemWasLastUpdated0Text,
                                         (Date.UtcNow - missingMedia.LastModifiedUtc).RoundUpToSecond())}" & vbCrLf
                End If
                notifychannelParams.SimpleText &= vbCrLf
                ' Every message ends with the task title and the configured warning period, so the
                ' recipient can see which watch raised it.
                notifychannelParams.SimpleText &=
                    $"{String.Format(My.Resources.TaskResources.MyriadScheduledTask0ConfiguredWarningDuration1Text,
                                     arg0:=Title,
                                     arg1:=checkWarningDuration)}" & vbCrLf
                notifychannelParams.LongText = notifychannelParams.SimpleText

                ' All alerts go out as a task-failed notification keyed by this task's reference.
                Dim sendNotificationResult = Await MyriadDatabase.NotificationManager.SendNotificationAsync(Notifications.NotificationTypeEnum.MyriadTaskFailed,
                                                                                                            TaskReference.ToInvariantString,
                                                                                                            notifychannelParams)
                ' The first send failure ends the run, so items later in id order get no
                ' notification.
                If Not String.IsNullOrWhiteSpace(sendNotificationResult.FailOrExceptionMessage) Then
                    Const DebugLevel As DebugMode = DebugMode.Error
                    Append(sendNotificationResult.FailOrExceptionMessage, DebugLevel)
                    TaskResult = New BooleanResult(False,
                                               String.Format(My.Resources.TaskResources.FailedToSendNotificationsStaleMediaColon0Text, sendNotificationResult.FailOrExceptionMessage))
                    SetStatus(TaskStatusEnum.Faulted)
                    Exit Try
                End If
            Next

            ' Reached only when every item was checked and each needed notification was sent.
            SetStatus(TaskStatusEnum.Finished)
            TaskResult = BooleanResult.TrueResult

        Catch ex As Exception
            TaskResult = New BooleanResult(False, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
        End Try

        ExitMethod("DoTaskWorkAsync")
        Return TaskResult

    End Function

    ''' <summary>
    ''' Logs the read failure and records a failed result with Faulted status. The caller must then
    ''' leave the Try block itself.
    ''' </summary>
    Private Sub FailReadingModifiedDates(failMessage As String)
        Append($"Failed to read Media Last Modified dates: {failMessage}", DebugMode.Error)
        TaskResult = New BooleanResult(False, failMessage)
        SetStatus(TaskStatusEnum.Faulted)
    End Sub


End Class
End Namespace
