Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

''' <summary>
''' This task downloads and/or installs a Media Pack. The Media CSV and Category files in a Media Pack
''' are imported into the Media and Category tables. Media in the MediaFiles folder are copied into the
''' HostLibraryFolder and then all files found (new and existing) to the End of Import Library Lookup is imported as Media.
''' This is a long running task that uses the Myriad Scheduler so that it will work with Server 2025
''' and does not need a separate multitenant manager.
''' </summary>
Public Class InstallMediaPackTask
    Inherits MyriadTaskBase

    Private _Params As InstallMediaPackTaskParams
    Private _MediaPackManager As MediaPackManager
    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                ' CType throws if value is not an InstallMediaPackTaskParams; an equal value is
                ' ignored and raises no change notification.
                _Params = CType(value, InstallMediaPackTaskParams)
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean = True

    Sub New()
        Title = "Install Media Pack"
        CanBeCancelled = False
    End Sub

    Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = "Install Media Pack"
        CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Dim returnResult As New BooleanResult
        Try
            SetStatus(TaskStatusEnum.Running)

            If _Params.DownloadMediaPack Then
                TaskResult = Await _MediaPackManager.DownloadMediaPackAsync(_Params.MediaPackLocation, Progress)
            Else
                ' Unzip the Media Pack locally and import it
                Dim checkProgress As ProgressItem = Nothing
                Dim importProgress As ProgressItem = Nothing

                ' Progress is only assigned during preparation; when it is Nothing, both progress
                ' items are passed on as Nothing.
                If Progress IsNot Nothing Then
                    checkProgress = New ProgressItem("Check/unpack Media Pack")
                    Progress.AddAction(checkProgress)

                    importProgress = New ProgressItem("Import Media Pack")
                    Progress.AddAction(importProgress)
                End If

                ' Set up temp folder
                Dim tFolder As String = IO.Path.Combine(IO.Path.GetTempPath, "MyriadMediaPack", DateTime.UtcNow.ToString("yyyy-MM-dd HH-mm-ss"))

                ' tFolder is named by the UTC time to the second, with hyphens because colons are
                ' not allowed in Windows paths.
                TaskResult = Await _MediaPackManager.ImportMediaPackAsync(_Params.MediaPackLocation, tFolder, checkProgress, importProgress)
            End If

            SetStatus(TaskStatusEnum.Finished)
        Catch ex As Exception
            ' A failure records an IntegerResult of 0 carrying the exception, so TaskResult is
            ' always replaced whichever branch threw.
            TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            returnResult = New BooleanResult(False, ex)
        End Try

        ' On success returnResult stays a default BooleanResult; the download or import outcome is
        ' carried in TaskResult, not in this return value.
        Return returnResult
    End Function

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        ' Preparation does no asynchronous work, matching PrepareTaskIsSynchronous.
        Await Task.CompletedTask
        Try
            _Params = EnsureParamsValid(Of InstallMediaPackTaskParams)(params)
            ' Only Nothing is rejected here.
            If _Params.MediaPackLocation Is Nothing Then Return New BooleanResult(False) With {.FailMessage = "No Media Pack location "}
            If MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = "No Myriad database object"}

            ' Ensure title and sub title set
            If _Params.DownloadMediaPack Then
                Title = "Download Media Pack"
            Else
                Title = "Install Media Pack"
            End If
            SubTitle = _Params.MediaPackLocation

            Progress = New GaldeLio.MyriadMediaEngineCore6.ProgressClassTracker

            ' DoTaskWorkAsync uses _MediaPackManager and _Params, so preparation must succeed
            ' before the task runs.
            _MediaPackManager = New MediaPackManager(MyriadDatabase)

            SetStatus(TaskStatusEnum.Prepared)

            Return BooleanResult.TrueResult()
        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try
    End Function

    Public Class InstallMediaPackTaskParams
        Inherits MyriadTaskParamsBase
        ' Parameters
        Public StartMediaId As Integer
        Public DownloadMediaPack As Boolean
        Public MediaPackLocation As String
    End Class

    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub
End Class
