' Installs a media pack into a Myriad database, or downloads one, as a task that cannot be
' cancelled. DoPrepareWorkAsync must run before DoTaskWorkAsync, because it stores the validated
' parameters and creates the MediaPackManager that the work step uses. The work step picks a
' download or a local import from the DownloadMediaPack flag. It puts the manager's result in
' TaskResult and reports success or failure through the returned BooleanResult.
Imports GaldeLio.Common6

Public Class InstallMediaPackMyriadTask
    Inherits MyriadTasks.MyriadTaskBase

    Public Class InstallMediaPackTaskParams
        Inherits MyriadTasks.MyriadTaskParamsBase
        Public DownloadMediaPack As Boolean
        Public MediaPackLocation As String

    End Class

    Private _Params As InstallMediaPackTaskParams

    Private _MediaPackManager As MediaPackManager

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        Me.Title = "Install Media Pack"
        CanBeCancelled = False

    End Sub

    Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)

        MyBase.New(creator, database, directory)
        Title = My.Resources.TaskResources.InstallMediaPackText
        CanBeCancelled = False

    End Sub

    Public Overrides Property Params As MyriadTasks.MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTasks.MyriadTaskParamsBase)
            'If the value is being changed
            If _Params Is Nothing OrElse _Params.Equals(value) = False Then
                _Params = CType(value, InstallMediaPackTaskParams)
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTasks.MyriadTaskParamsBase) As Task(Of BooleanResult)

        ' Gives the Async function an Await, since every step below runs synchronously.
        Await Task.CompletedTask
        Try
            _Params = EnsureParamsValid(Of InstallMediaPackTaskParams)(params)
            ' Only Nothing is rejected here; an empty location string gets through.
            If _Params.MediaPackLocation Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NoMediaPackLocationText}
            End If

            If Not MyriadDatabase Is Nothing Then
                ' A title that is already set is kept unless the task has no reference yet.
                If Me.TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Me.Title) Then
                    If _Params.DownloadMediaPack Then
                        Me.Title = My.Resources.TaskResources.DownloadMediaPackText
                    Else
                        Me.Title = My.Resources.TaskResources.InstallMediaPackText
                    End If
                    Me.SubTitle = _Params.MediaPackLocation
                End If
                ' A new tracker is created on each prepare, so progress from an earlier run is not
                ' carried over.
                Me.Progress = New MyriadMediaEngineCore6.ProgressClassTracker
                _MediaPackManager = New MediaPackManager(MyriadDatabase)
                SetStatus(TaskStatusEnum.Prepared)
                Return BooleanResult.TrueResult
            Else
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If
        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try

    End Function


    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Dim result As New BooleanResult
        SetStatus(TaskStatusEnum.Running)
        Try
            If _Params.DownloadMediaPack Then
                Me.TaskResult = Await _MediaPackManager.DownloadMediaPackAsync(_Params.MediaPackLocation, Progress)
            Else
                Dim txt As Common6.ProgressItem = Nothing
                Dim deleteSlideText As Common6.ProgressItem = Nothing
                ' Without a tracker both items stay Nothing and are passed to the import as
                ' Nothing.
                If Progress IsNot Nothing Then
                    txt = New Common6.ProgressItem(My.Resources.DatabaseResources.CheckUnpackMediaPackText)
                    Me.Progress.AddAction(txt)
                    deleteSlideText = New Common6.ProgressItem(My.Resources.DatabaseResources.ImportMediaPackText)
                    Me.Progress.AddAction(deleteSlideText)
                End If
                ' Each import unpacks into its own timestamped folder under the temp path. The
                ' time part uses hyphens instead of colons, which Windows paths do not allow. Two
                ' imports started in the same second share a folder.
                Dim unpackFolder = IO.Path.Combine(IO.Path.GetTempPath, "MyriadMediaPack", Date.UtcNow.ToString("yyyy-MM-dd HH-mm-ss"))
                Me.TaskResult = Await _MediaPackManager.ImportMediaPackAsync(_Params.MediaPackLocation, unpackFolder, txt, deleteSlideText)
            End If
            SetStatus(TaskStatusEnum.Finished)
        Catch ex As Exception
            ' A failure replaces any partial result with a zero IntegerResult that carries the
            ' exception.
            Me.TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            result = New BooleanResult(False, ex)
        End Try

        ' On success this is the BooleanResult created at the start, unchanged.
        Return result
    End Function

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))

    End Sub

End Class
