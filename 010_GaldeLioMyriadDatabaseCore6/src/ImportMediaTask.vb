' Runs a background task that imports a media file or transport file into a media item, or
' replaces an existing item's audio with a new file. DoPrepareWorkAsync must run first: it
' validates the params, stores them in _Params, sets the title and links a progress tracker into
' the import params. DoTaskWorkAsync then reads _Params and picks one of three paths, putting the
' outcome in TaskResult. Its own BooleanResult turns false only when an exception is thrown, so
' import failures show only in TaskResult.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports PushoverDotNet
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

Public Class ImportMediaTask
    Inherits MyriadTaskBase

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' Only a value that differs replaces the field and raises the change notice;
            ' DirectCast throws if the value is another params type.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = DirectCast(value, ImportMediaTaskParams)
                Me.NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
        Get
            Return _PrepareTaskIsSynchronous
        End Get
    End Property

    Private _Params As ImportMediaTaskParams

    Private _PrepareTaskIsSynchronous As Boolean = True

    Public Sub New()
        Me.Title = "Import Media file"
        ' Neither constructor lets the task be cancelled once started.
        Me.CanBeCancelled = False
    End Sub


    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Me.Title = "Import Media file"
        Me.CanBeCancelled = False
    End Sub

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        'No metrics necessary
    End Sub

    Public Class ImportMediaTaskParams
        Inherits MyriadTaskParamsBase

        Public Filename As String
        Public MediaId As Integer
        ''' <summary>
        ''' The runtime type chooses the path: ImportMediaFileParams means a media import or
        ''' replace, and anything else is cast to ImportTransportFileParams.
        ''' </summary>
        Public ImportParams As MyriadMedia.ImportItemBase
        Public ReplaceMode As Boolean
    End Class

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Const DebugThis = DebugMode.Release
        EnterMethod(DebugThis)

        ' Left at its default unless an exception is caught, so a failed import still returns this
        ' value.
        Dim result As New BooleanResult

        SetStatus(TaskStatusEnum.Running)
        Try
            If TypeOf _Params.ImportParams Is MyriadMedia.ImportMediaFileParams Then
                If _Params.ReplaceMode Then
                    Dim p = Await MyriadDatabase.Media.ReadItemAsync(_Params.MediaId)
                    ' The null-conditional covers a missing read result as well as a missing item.
                    If p?.Result Is Nothing Then
                        Append("Failed to read existing Media item")
                        TaskResult = New ObjectResult(Of MediaItem)(p)
                    ElseIf p.Result.TotalLength < TimeSpan.Zero Then
                        Append("Existing Media item is empty")
                        TaskResult = New ObjectResult(Of MediaItem)(Nothing, "The existing media item is empty so cannot have it's audio replaced", Nothing)
                    Else
                        Dim replResult = Await MyriadDatabase.Media.ReplaceMediaItemAudioAsync(p.Result, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportMediaFileParams), True, False, True)
                        Append($"result: '{replResult}'")
                        If replResult.Result Then
                            ' The item is read again after replacement so TaskResult carries its
                            ' updated state, not the copy read before.
                            Dim m = MyriadDatabase.Media.ReadEntireItem(_Params.MediaId, True)
                            If m Is Nothing Then
                                TaskResult = New ObjectResult(Of MediaItem)(Nothing, "Media item's audio was replaced but could not be read back from the MediaWall")
                            Else
                                TaskResult = New ObjectResult(Of MediaItem)(m)

                            End If
                        Else
                            TaskResult = New ObjectResult(Of MediaItem)(Nothing, "The media could not be replaced")
                        End If
                    End If

                    'Delete the file - the task has finished
                    Try
                        ' In replace mode the source file is deleted whatever the outcome, and any
                        ' delete error is swallowed so it cannot fault a finished task.
                        DFSDelete(_Params.Filename)
                    Catch ex As Exception

                    End Try
                Else
                    Dim importResult = Await MyriadDatabase.Media.ImportMediaFileAsync(_Params.MediaId, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportMediaFileParams), True)

                    TaskResult = New ObjectResult(Of MediaItem)(importResult.MediaItem) With {.FailMessage = importResult.FailureReason}
                End If

            Else
                ' A non-null ImportParams of any type other than ImportTransportFileParams makes
                ' DirectCast throw, and the task is then marked Faulted.
                Dim importResult = Await MyriadDatabase.Media.ImportTransportFileAsync(_Params.MediaId, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportTransportFileParams), True)

                TaskResult = New ObjectResult(Of MediaItem)(importResult.MediaItem) With {.FailMessage = importResult.FailureReason}
            End If

            Me.SetStatus(TaskStatusEnum.Finished)
        Catch ex As Exception
            ' On failure TaskResult becomes an IntegerResult, not an ObjectResult(Of MediaItem),
            ' so readers must check its type.
            Me.TaskResult = New IntegerResult(0, ex)
            Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
            result = New BooleanResult(False, ex)
        Finally
            ExitMethod(DebugThis)
        End Try

        Return result

    End Function
    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        Const DebugThis = DebugMode.Release
        EnterMethod(DebugThis)

        ' Gives the Async method an await; everything after it runs synchronously, matching
        ' PrepareTaskIsSynchronous.
        Await Task.CompletedTask

        Try
            _Params = EnsureParamsValid(Of ImportMediaTaskParams)(params)

            ' Checks run in order and return early without changing status; a MediaId of 0 means
            ' no item was given.
            If _Params.MediaId = 0 Then
                Return New BooleanResult(False) With {.FailMessage = "No Media ID specified"}
            ElseIf Not CheckFileExists(_Params.Filename) Then
                Return New BooleanResult(False) With {.FailMessage = $"File: {_Params.Filename} cannot be found"}
            ElseIf MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = "No Myriad database object"}
            End If

            If TypeOf _Params.ImportParams Is MyriadMedia.ImportMediaFileParams Then
                If _Params.ReplaceMode Then
                    Me.Title = "Replace Media with file"
                Else
                    Me.Title = "Import Media file"
                End If
            Else
                Me.Title = "Import Transport file"
            End If
            ' The media ID is shown as the subtitle, so the task list shows which item is being
            ' imported.
            Me.SubTitle = _Params.MediaId

            Me.Progress = New ProgressClassTracker
            ' The same tracker is handed to the import params, so the media engine's progress
            ' reports reach this task.
            _Params.ImportParams.Progress = Me.Progress


            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult

        Catch ex As Exception
            ' The status is set without the exception, which is passed back only in the returned
            ' result.
            Me.SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        Finally
            ExitMethod(DebugThis)
        End Try

    End Function


End Class
