' Runs a configured media import group as a task in two stages. DoPrepareWorkAsync validates the
' parameters, forces a periodic check, and builds a title and a fresh progress tracker. It then
' creates an ImporterGroup that reports into that tracker and initialises it. DoTaskWorkAsync
' later asks that same group to look for new files and stores the outcome in TaskResult.
' _ImporterGroup is the state shared by these steps, so the work step depends on prepare having
' run first, and Dispose releases the group.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6

Public Class ImporterGroupTask
    Inherits MyriadTaskBase

    Private _Params As ImporterGroupTaskParams
    ''' <summary>
    ''' Nothing in this class ever changes this, so preparation is always reported as synchronous.
    ''' </summary>
    Private _PrepareTaskIsSynchronous As Boolean = True
    Private _ImporterGroup As ImporterGroup

    Public Sub New()
        MyBase.New
        Title = "Import Media (Advanced)"
        CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As GaldeLio.Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = "Import Media (Advanced)"
        CanBeCancelled = False
    End Sub

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' A change notification is raised only when the stored value actually differs. The
            ' value lands in a field typed as ImporterGroupTaskParams.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = value
                NotifyPropertyChanged(NameOf(Params))
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
        Get
            Return _PrepareTaskIsSynchronous
        End Get
    End Property

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Any exception is swallowed, for example when _Params is still Nothing before
        ' preparation, so gathering metrics never disturbs the task.
        Try
            With _Params.Params
                props("SourceType") = .SourceType.ToString
                props("SourceFileSelectionType") = .SourceFileSelectionType.ToString
                props("DestinationMediaItemType") = .DestinationMediaItemType.ToString
            End With
        Catch ex As Exception
            ' don;t do anything
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The null-conditional call covers a task that is disposed before preparation created a
        ' group.
        _ImporterGroup?.Dispose()
        _ImporterGroup = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Public Class ImporterGroupTaskParams
        Inherits MyriadTaskParamsBase
        Public Params As GroupSettings

        Public Sub New()
            MyBase.New
        End Sub
    End Class

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        EnterMethod2(DebugMode.Tasks, "")
        Dim _result As New BooleanResult

        SetStatus(TaskStatusEnum.Running)

        Try
            Progress.AddAction(Title & " " & SubTitle)
            ' If preparation never ran, _ImporterGroup is Nothing, and the failure is caught below
            ' as a faulted task.
            Dim seekForChanges = Await _ImporterGroup.CheckForNewFilesToImportAsync
            ' On success the check's outcome goes into TaskResult, while the returned _result
            ' stays the default BooleanResult created above.
            TaskResult = New BooleanResult(seekForChanges)
            SetStatus(TaskStatusEnum.Finished)
        Catch ex As Exception
            TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            _result = New BooleanResult(False, ex)
        Finally
            ExitMethod2(DebugMode.Tasks, "")
        End Try

        Return _result
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        EnterMethod2(DebugMode.Tasks, "")
        Await Task.CompletedTask

        Try
            _Params = EnsureParamsValid(Of ImporterGroupTaskParams)(params)
            ' The check type is overwritten to Periodic whatever the caller set, and this changes
            ' the settings object held in the parameters.
            _Params.Params.CheckType = GroupSettings.CheckTypeEnum.Periodic

            Title = $"Import Media {_Params.Params.SourceLocationDescription} into {_Params.Params.DestinationMediaSummary}"
            ' Each preparation gets a new tracker, which is handed to the group so its progress
            ' appears on this task.
            Progress = New ProgressClassTracker

            _ImporterGroup = New ImporterGroup(MyriadDatabase) With {
                .Progress = Progress,
                .UsingExternalProgress = True,
                .Settings = _Params.Params}

            ' The group is prepared and validated: its source must start before the state is Prepared.
            If Not Await _ImporterGroup.InitialiseGroupAsync(Nothing, True) Then
                ' If initialisation reports failure, the task faults and never reaches Prepared.
                SetStatus(TaskStatusEnum.Faulted)
                Return BooleanResult.FalseResult
            End If
            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult
        Catch ex As Exception
            ' Exceptions are turned into a faulted status and a returned result instead of being
            ' rethrown.
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        Finally
            ExitMethod2(DebugMode.Tasks, "")
        End Try
    End Function

End Class
