Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.PlayHistory
Imports GaldeLio.MyriadDatabaseCore6.PlayHistory

Namespace MyriadTasks

    ''' <summary>
    ''' Background task that turns the stored ExportPlayLogsTaskParams into one or more export files
    ''' through PlayHistoryShared.
    ''' </summary>
    Public Class ExportPlayLogsMyriadTask
        Inherits MyriadTaskBase

        ''' <summary>
        ''' Shared between preparation and execution; DoTaskWorkAsync dereferences it without a null
        ''' check, so it must be set before the task runs.
        ''' </summary>
        Private _params As ExportPlayLogsTaskParams

        ''' <summary>
        ''' Marks the task as not cancellable, even though the database read still receives the base
        ''' CancellationToken.
        ''' </summary>
        Public Sub New(ByVal creator As MyriadUser, ByVal database As MyriadDatabase, ByVal directory As Directory6.DirectoryDatabase)
            MyBase.New(creator, database, directory)

            Me.Title = My.Resources.TaskResources.ExportPlayLogsTaskNameText
            Me.CanBeCancelled = False
        End Sub

        ''' <summary>
        ''' Only an ExportPlayLogsTaskParams can be assigned; DirectCast throws for any other params
        ''' type, and change notification is raised only when the new value differs by Equals.
        ''' </summary>
        Public Overrides Property Params As MyriadTaskParamsBase
            Set(ByVal value As MyriadTaskParamsBase)
                If Me._params Is Nothing OrElse Not Me._params.Equals(value) Then
                    Me._params = DirectCast(value, ExportPlayLogsTaskParams)
                    Me.NotifyPropertyChanged(NameOf(Params))
                End If
            End Set
            Get
                Return Me._params
            End Get
        End Property

        ''' <summary>
        ''' Runs the whole export. Status goes Running, then Finished or Faulted, and progress is
        ''' set to 0 at the start and 100 at the end.
        ''' </summary>
        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
            Await Task.CompletedTask

            Me.SetStatus(TaskStatusEnum.Running)
            Me.SetProgress(0.0F)

            Try
                Dim localparams As ExportPlayLogsTaskParams = Me._params

                '-- Prepare filter dates
                Dim firstHourUtc As DateTime = ParseDate(Me._params.FirstHourUtcString)
                Dim lastHourUtc As DateTime = ParseDate(Me._params.LastHourUtcString)

                '-- Round last hour up, by adding 1 hour to the change when read, then
                '   removing 1 second from the final result
                lastHourUtc = lastHourUtc.AddHours(1.0)
                ' Makes the last hour inclusive: a last hour of 14:00 becomes 15:00 and then
                ' 14:59:59, so every record in that hour is read without reaching the next one.
                Dim endDateTimeUtc As DateTime = lastHourUtc.AddSeconds(-1.0)

                '-- Prepare read params
                Dim readParams As New IPlayLog.ReadDisplayItemsParams With {
                    .UseMediaIdRange = localparams.UseMediaRange,
                    .StartMediaId = localparams.StartMediaId,
                    .EndMediaId = localparams.EndMediaId,
                    .StationId = localparams.StationId,
                    .LocationId = localparams.LocationId,
                    .UseItemType = localparams.SpecificItemType,
                    .ItemType = localparams.ItemType,
                    .OnAirOnly = localparams.OnAirOnly,
                    .IncludePreviews = localparams.IncludePreviews,
                    .StartDateTimeUtc = firstHourUtc,
                    .EndDateTimeUtc = endDateTimeUtc _
                    }

                ' All filtering by station, location, media range, item type and on-air state
                ' happens in this one read; the loop below only splits the result by time.
                Dim playLogs As List(Of MyriadMediaEngineCore6.PlayHistory.PlayLogItemViewModel) = Await Me.MyriadDatabase.PlayLog.ReadDisplayItemsAsync(readParams, Me.CancellationToken, True)
                ' A failed read and an empty result both fault the task with different messages,
                ' so no file is written when nothing matches.
                If playLogs Is Nothing Then Throw New Exception(My.Resources.DatabaseResources.AnErrorOccurredReadingPlayLogsText)
                If playLogs.Count = 0 Then Throw New Exception(My.Resources.DatabaseResources.NoPlayLogsWereAvailableForSpecifiedFiltersText)

                '-- Prepare classes
                Dim currentDateTimeLocal As DateTime = firstHourUtc.ToLocalTime()
                ' Periods are walked in local time because the logs are grouped by their
                ' StartDateLocal values.
                Dim endDateTimeLocal As DateTime = endDateTimeUtc.ToLocalTime()
                ' A filename format containing "h" in either case switches to one file per hour;
                ' otherwise one file is written per day. A null format counts as daily.
                Dim useMonthExport As Boolean = If(localparams.LogFilesLocation.FilenameFormat, "").IndexOf("h", StringComparison.InvariantCultureIgnoreCase) >= 0

                '-- Loop thorugh days
                While currentDateTimeLocal < endDateTimeLocal OrElse (Not useMonthExport AndAlso currentDateTimeLocal.Date = endDateTimeLocal.Date)
                    '-- Select play logs for this hour
                    Dim logsForExport As List(Of MyriadMediaEngineCore6.PlayHistory.PlayLogItemViewModel) = playLogs.Where(
                        Function(pl)
                            ' Daily mode matches on date only. Hourly mode also requires the same
                            ' hour, so a record at 10:45 belongs to the 10:00 period.
                            Return pl.StartDateLocal.Date = currentDateTimeLocal.Date AndAlso (Not useMonthExport OrElse pl.StartDateLocal.Hour = currentDateTimeLocal.Hour)
                        End Function).ToList()

                    ' Only the first name the location produces for this period is used, so each
                    ' period writes exactly one file.
                    Dim filename As String = localparams.LogFilesLocation.GetFilenames(currentDateTimeLocal).First()

                    ' The CSV branch exports the period's records as is, with a comma delimiter.
                    ' It runs even when the period has no records.
                    If localparams.ExportType = ExportTypeEnum.CsvFile Then
                        '-- Full export
                        Dim exportResult As BooleanResult = Await PlayHistoryShared.ExportPlayLogsToCsvFileAsync(logsForExport.ToList(), Me.MyriadDatabase, filename, ",")
                        ' Throwing here aborts all later periods, and files already written for
                        ' earlier periods remain.
                        If Not exportResult.Result Then Throw New Exception(exportResult.FailOrExceptionMessage())
                    Else
                        Dim progress As New ProgressItem
                        ' A fresh progress item for each period is registered with the task's
                        ' progress before the report runs, so the report can update it.
                        Me.Progress.AddAction(progress)

                        '-- Load selected format
                        Dim availableFormats As List(Of CopyrightReportFormat) = PlayHistoryShared.ReadAvailableCopyrightReportFormats(Me.MyriadDatabase)
                        Dim currentFormat As CopyrightReportFormat = availableFormats.Where(Function(af) String.Equals(Path.GetFileName(af.Filename), Me._params.CopyrightReportFilename, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault

                        Dim reportRun As Common6.ObjectResult(Of List(Of CopyrightReportResultItem)) = Await PlayHistoryShared.RunCopyrightReportAsync(New PlayHistoryShared.RunCopyrightParams With {
                            .MyriadDatabase = Me.MyriadDatabase,
                            .StationId = localparams.StationId,
                            .Format = currentFormat,
                            .PlayLogs = logsForExport,
                            .Progress = progress}
                        )

                        If reportRun Is Nothing Then Throw New Exception(My.Resources.DatabaseResources.AnErrorOccurredCreatingCopyrightReportText)
                        ' A report with no result items produces no file for that period, unlike
                        ' the CSV branch.
                        If reportRun.Result.Any Then
                            Dim exportResult As BooleanResult = Await PlayHistoryShared.ExportCopyrightReportToCsvFileAsync(reportRun.Result, currentFormat, filename)
                            If Not exportResult.Result Then Throw New Exception(exportResult.FailOrExceptionMessage())
                        End If
                    End If

                    '-- Move to next date/hour
                    If useMonthExport Then
                        ' Hourly mode steps one hour at a time, so each hour between the first and
                        ' the end gets its own file.
                        currentDateTimeLocal = currentDateTimeLocal.AddHours(1.0)
                    Else
                        ' Daily mode keeps the starting time of day and steps a whole day.
                        currentDateTimeLocal = currentDateTimeLocal.AddDays(1.0)
                    End If
                End While

                Me.SetProgress(100.0F)
                Me.SetStatus(TaskStatusEnum.Finished)

                Return BooleanResult.TrueResult()

            Catch ex As Exception
                ' Every exception, including the empty-read ones above, is stored as the task
                ' result and reported through the Faulted status instead of being rethrown.
                Me.TaskResult = New BooleanResult(ex)
                Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
                Return Me.TaskResult
            End Try
        End Function

        ''' <summary>
        ''' Converts the incoming params to the export type through the base class and marks the
        ''' task Prepared. A conversion failure is returned as a failed result rather than thrown.
        ''' </summary>
        Protected Overrides Async Function DoPrepareWorkAsync(ByVal params As MyriadTaskParamsBase) As Task(Of BooleanResult)
            Try
                '-- Force as new type of params
                Me._params = MyBase.EnsureParamsValid(Of ExportPlayLogsMyriadTask.ExportPlayLogsTaskParams)(params)

                Me.SetStatus(TaskStatusEnum.Prepared)

                Await Task.CompletedTask

                Return BooleanResult.TrueResult()

            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try
        End Function

        ''' <summary>
        ''' Filter and output settings for the export. Each setter raises a change notification only
        ''' when the value actually changes.
        ''' </summary>
        Public Class ExportPlayLogsTaskParams
            Inherits MyriadTaskParamsWithDatesBase

            ''' <summary>
            ''' Station and location default to -1 and are passed unchanged into the play-log read.
            ''' </summary>
            Private _StationId As Integer = -1
            Private _LocationId As Integer = -1
            Private _ExportType As ExportTypeEnum = ExportTypeEnum.CopyrightReport
            Private _CopyrightReportFilename As String
            Private _UseMediaRange As Boolean
            ''' <summary>
            ''' The default media-id bounds go into the read together with UseMediaRange, which the
            ''' read uses to decide whether the range applies.
            ''' </summary>
            Private _StartMediaId As Integer = 1
            Private _EndMediaId As Integer = 99999999
            Private _SpecificItemType As Boolean
            Private _ItemType As MyriadCore6.MediaItemTypes = MyriadCore6.MediaItemTypes.PlayList
            Private _OnAirOnly As Boolean
            Private _IncludePreviews As Boolean

            ''' <summary>
            ''' The task reads FilenameFormat and GetFilenames from this object, so it must be
            ''' assigned before the export runs.
            ''' </summary>
            Private _LogFilesLocation As LogFilesLocation

            Public Property StationId() As Integer
                Set(ByVal value As Integer)
                    If Not Me._StationId.Equals(value) Then
                        Me._StationId = value
                        Me.NotifyPropertyChanged(NameOf(StationId))
                    End If
                End Set
                Get
                    Return Me._StationId
                End Get
            End Property

            Public Property LocationId() As Integer
                Set(ByVal value As Integer)
                    If Not Me._LocationId.Equals(value) Then
                        Me._LocationId = value
                        Me.NotifyPropertyChanged(NameOf(LocationId))
                    End If
                End Set
                Get
                    Return Me._LocationId
                End Get
            End Property

            Public Property ExportType() As ExportTypeEnum
                Set(ByVal value As ExportTypeEnum)
                    If Not Me._ExportType.Equals(value) Then
                        Me._ExportType = value
                        Me.NotifyPropertyChanged(NameOf(ExportType))
                        ' IsReportExport is derived from ExportType, so its notification is raised
                        ' here as well; bindings on it would otherwise go stale.
                        Me.NotifyPropertyChanged(NameOf(IsReportExport))
                    End If
                End Set
                Get
                    Return Me._ExportType
                End Get
            End Property

            Public Property CopyrightReportFilename() As String
                Set(ByVal value As String)
                    ' A null current value always takes the assignment path, which avoids calling
                    ' Equals on Nothing.
                    If Me._CopyrightReportFilename Is Nothing OrElse Not Me._CopyrightReportFilename.Equals(value) Then
                        Me._CopyrightReportFilename = value
                        Me.NotifyPropertyChanged(NameOf(CopyrightReportFilename))
                    End If
                End Set
                Get
                    Return Me._CopyrightReportFilename
                End Get
            End Property

            Public ReadOnly Property IsReportExport() As Boolean
                Get
                    Return (Me.ExportType = ExportTypeEnum.CopyrightReport)
                End Get
            End Property

            Public Property UseMediaRange() As Boolean
                Set(ByVal value As Boolean)
                    If Not Me._UseMediaRange.Equals(value) Then
                        Me._UseMediaRange = value
                        Me.NotifyPropertyChanged(NameOf(UseMediaRange))
                    End If
                End Set
                Get
                    Return Me._UseMediaRange
                End Get
            End Property

            Public Property StartMediaId() As Integer
                Set(ByVal value As Integer)
                    If Not Me._StartMediaId.Equals(value) Then
                        Me._StartMediaId = value
                        Me.NotifyPropertyChanged(NameOf(StartMediaId))
                    End If
                End Set
                Get
                    Return Me._StartMediaId
                End Get
            End Property

            Public Property EndMediaId() As Integer
                Set(ByVal value As Integer)
                    If Not Me._EndMediaId.Equals(value) Then
                        Me._EndMediaId = value
                        Me.NotifyPropertyChanged(NameOf(EndMediaId))
                    End If
                End Set
                Get
                    Return Me._EndMediaId
                End Get
            End Property

            Public Property SpecificItemType() As Boolean
                Set(ByVal value As Boolean)
                    If Not Me._SpecificItemType.Equals(value) Then
                        Me._SpecificItemType = value
                        Me.NotifyPropertyChanged(NameOf(SpecificItemType))
                    End If
                End Set
                Get
                    Return Me._SpecificItemType
                End Get
            End Property

            Public Property ItemType() As MyriadCore6.MediaItemTypes
                Set(ByVal value As MyriadCore6.MediaItemTypes)
                    If Not Me._ItemType.Equals(value) Then
                        Me._ItemType = value
                        Me.NotifyPropertyChanged(NameOf(ItemType))
                    End If
                End Set
                Get
                    Return Me._ItemType
                End Get
            End Property

            Public Property OnAirOnly() As Boolean
                Set(ByVal value As Boolean)
                    If Not Me._OnAirOnly.Equals(value) Then
                        Me._OnAirOnly = value
                        Me.NotifyPropertyChanged(NameOf(OnAirOnly))
                    End If
                End Set
                Get
                    Return Me._OnAirOnly
                End Get
            End Property

            Public Property IncludePreviews() As Boolean
                Set(ByVal value As Boolean)
                    If Not Me._IncludePreviews.Equals(value) Then
                        Me._IncludePreviews = value
                        Me.NotifyPropertyChanged(NameOf(IncludePreviews))
                    End If
                End Set
                Get
                    Return Me._IncludePreviews
                End Get
            End Property

            Public Property LogFilesLocation() As LogFilesLocation
                Set(ByVal value As LogFilesLocation)
                    ' Like the other reference-type setters, a null current value always takes the
                    ' assignment path, which avoids calling Equals on Nothing.
                    If Me._LogFilesLocation Is Nothing OrElse Not Me._LogFilesLocation.Equals(value) Then
                        Me._LogFilesLocation = value
                        Me.NotifyPropertyChanged(NameOf(LogFilesLocation))
                    End If
                End Set
                Get
                    Return Me._LogFilesLocation
                End Get
            End Property
        End Class

        Public Enum ExportTypeEnum
            <Description("CSV file")> CsvFile
            <Description("Copyright report")> CopyrightReport
        End Enum
    End Class
End Namespace
