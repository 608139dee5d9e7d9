' Mixes one logged hour of a station's output down to a temporary MP3 and uploads it to Mixcloud,
' optionally with a picture and a track list. DoPrepareWorkAsync validates and stores the
' parameters, and DoTaskWorkAsync then runs two child tasks in strict order: a LogHourMixdownTask
' writes the file, and a PublishToMixcloudTask uploads it. Each child is prepared, started and
' polled until it reaches a terminal status. The mixdown file path also locates the cue sheet used
' for track sections. The class is compiled only when TARGET_OS_WINDOWS is defined.
#If TARGET_OS_WINDOWS Then

Imports System.Drawing
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Publishing6.Mixcloud

Public Class PublishLogHourToMixcloudTask
    Inherits MyriadTaskBase

#Region "Task parameters & primary task methods"
    ''' <summary>
    ''' PublishItem supplies the upload metadata. DoTaskWorkAsync fills in its audio file, picture
    ''' and sections. ImageData may be in any format Image.FromStream can decode, because it is
    ''' re-encoded as PNG before upload.
    ''' </summary>
    Public Class PublishLogHourToMixcloudTaskParams
        Inherits MyriadTaskParamsBase

        Public StationId As Integer
        Public LogHourStartUtc As Date
        Public PublishItem As MixcloudUpload
        Public PublishSettings As MixcloudSettings
        Public ImageData As Byte()
        Public IncludeTrackList As Boolean
    End Class

    Private _params As PublishLogHourToMixcloudTaskParams

    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' Change notification is raised only when the value differs. CType throws if a
            ' different params type is assigned.
            If IsNothing(_params) OrElse Not _params.Equals(value) Then
                _params = CType(value, PublishLogHourToMixcloudTaskParams)
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in the class changes this value, so preparation always reports as synchronous.
    ''' </summary>
    Private _PrepareTaskIsSynchronous As Boolean = True
    Public Overrides ReadOnly Property PrepareTaskIsSynchronous As Boolean
        Get
            Return _PrepareTaskIsSynchronous
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

        Title = "Publish Log Hour to Mixcloud"
        CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)

        Title = "Publish Log Hour to Mixcloud"
        CanBeCancelled = False
    End Sub

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        Dim iResult As BooleanResult = Nothing

        Dim sTempLogHourMediaFile As String = Nothing
        Dim sTempResizedImage As String = Nothing

        SetStatus(TaskStatusEnum.Running)
        SubTitle = "Mixing Log items..."

        Try
            ' The child task shares this task's user, databases and Progress object, so its
            ' progress captions reach OnProgressCaptionChanged and update SubTitle here.
            Dim lhmTask As New LogHourMixdownTask(MyriadUser, MyriadDatabase, DirectoryDatabase)
            lhmTask.Progress = Progress

            Dim lhmParams As New LogHourMixdownTask.LogHourMixdownTaskParams
            lhmParams.LogHourStartUtc = _params.LogHourStartUtc
            lhmParams.StationId = _params.StationId
            ' The mixdown format is fixed at MP3, 44.1 kHz, stereo, 320 kbps constant bit rate.
            lhmParams.AudioFormat = New Multimedia6.AudioFormat(
                Multimedia6.AudioFormat.FormatTypeEnum.mp3_MPEG1_Layer3,
                Multimedia6.AudioFormat.SamplerateEnum.SR_CD_44100,
                Multimedia6.AudioFormat.ChannelsEnum.Stereo,
                Multimedia6.AudioFormat.BitRateEnum.BR_320_kbps_CBR
            )
            lhmParams.DestinationType = LogHourMixdownTask.DestinationTypeEnum.File

            ' The path is stored in the outer variable before the mixdown runs, so the Finally
            ' block can delete it even when the mixdown fails.
            sTempLogHourMediaFile = GetTempFilename(".mp3")
            lhmParams.Filepath = sTempLogHourMediaFile

            Dim lhmPrepResult = Await lhmTask.PrepareTaskAsync(lhmParams, TaskManager)
            If Not lhmPrepResult.Result Then
                Throw New InvalidOperationException(lhmPrepResult.FailOrExceptionMessage())
            End If

            Dim lhmStartResult = lhmTask.StartTask
            If Not lhmStartResult.Result Then
                Throw New InvalidOperationException(lhmStartResult.FailOrExceptionMessage())
            End If

            ' Polls every 100 ms with no timeout. A child that never reaches Faulted, Finished or
            ' Cancelled keeps this loop waiting.
            Do Until {TaskStatusEnum.Faulted, TaskStatusEnum.Finished, TaskStatusEnum.Cancelled}.Contains(lhmTask.Status)
                Await Task.Delay(100)
            Loop
            ' Failure is judged by the message, not the status. Any non-empty string compares
            ' greater than "", so a result with an empty message lets the upload proceed.
            If lhmTask.TaskResult.FailOrExceptionMessage > "" Then
                Throw New InvalidOperationException(lhmTask.TaskResult.FailOrExceptionMessage)
            End If


            SubTitle = "Uploading to Mixcloud..."

            Dim uploadTask As New PublishToMixcloudTask(MyriadUser, MyriadDatabase, DirectoryDatabase)
            uploadTask.Progress = Progress

            Dim uploadparams As New PublishToMixcloudTask.MixcloudPublishTaskParams
            uploadparams.PublishSettings = _params.PublishSettings
            uploadparams.SourceType = PublishToMixcloudTask.SourceTypeEnum.File

            Dim uploadItem = _params.PublishItem
            ' Points the upload at the mixdown output file.
            uploadItem.AudioFile = lhmParams.Filepath

            ' The picture is attached only if its PNG file is between 1 byte and 10 MiB
            ' (10,485,760 bytes). Any decode or save exception is swallowed, so a bad image drops
            ' the picture but never fails the upload.
            If _params.ImageData IsNot Nothing Then
                Try
                    Using ms As New IO.MemoryStream(_params.ImageData)
                        Using img As Image = Image.FromStream(ms)
                            sTempResizedImage = GetTempFilename(".png")
                            img.Save(sTempResizedImage, Drawing.Imaging.ImageFormat.Png)
                            If IsInRange(New IO.FileInfo(sTempResizedImage).Length, 1, 10 * 1024 * 1024) Then
                                uploadItem.PictureFilename = sTempResizedImage
                            End If
                        End Using
                    End Using
                Catch ex As Exception
                End Try
            End If

            ' A track list is built only when requested, when the item has no sections yet, and
            ' when the database exports cue information. The cue sheet is expected beside the MP3
            ' with its extension swapped, for example x.mp3 becomes x.cue.
            If _params.IncludeTrackList AndAlso Not uploadItem.HasSections AndAlso MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then
                Dim cueFilepath As String = IO.Path.ChangeExtension(sTempLogHourMediaFile, ".cue")
                Dim cueItems As List(Of MediaNowPlayingItem) = Nothing
                ' A missing or empty cue file leaves cueItems as Nothing, so no sections are added
                ' and the upload still goes ahead.
                If GetFileLength(cueFilepath) > 0 Then
                    Dim cueReadResult = Await CueFileReader.ReadItemsAsync(cueFilepath)
                    If cueReadResult?.Result IsNot Nothing Then
                        cueItems = cueReadResult.Result
                    End If

                End If

                If cueItems IsNot Nothing Then
                    For Each cueItem In cueItems
                        ' Multiple artists are joined with ", ". Blank titles and artists are
                        ' replaced with placeholders below.
                        Dim section As New MixcloudUploadSection With {
                            .TrackTitle = cueItem.ItemTitle,
                            .ArtistName = Join(cueItem.Artists.ToArray, ", "),
                            .StartTime = cueItem.Start
                        }
                        If String.IsNullOrWhiteSpace(section.TrackTitle) Then
                            section.TrackTitle = "Unknown Title"
                        End If
                        If String.IsNullOrWhiteSpace(section.ArtistName) Then
                            section.ArtistName = "Unknown Artist"
                        End If
                        uploadItem.Sections.Add(section)
                    Next
                End If

            End If

            uploadparams.PublishItem = uploadItem

            Dim uploadPrepResult = Await uploadTask.PrepareTaskAsync(uploadparams, TaskManager)
            If Not uploadPrepResult.Result Then
                Throw New InvalidOperationException(uploadPrepResult.FailOrExceptionMessage())
            End If

            Dim uploadStartResult = uploadTask.StartTask()
            If Not uploadStartResult.Result Then
                Throw New InvalidOperationException(uploadStartResult.FailOrExceptionMessage())
            End If
            Do Until {TaskStatusEnum.Faulted, TaskStatusEnum.Finished, TaskStatusEnum.Cancelled}.Contains(uploadTask.Status)
                Await Task.Delay(100)
            Loop
            ' Only a Faulted upload counts as failure. Finished and Cancelled both produce a true
            ' result.
            If uploadTask.Status = TaskStatusEnum.Faulted Then
                TaskResult = BooleanResult.FalseResult
            Else
                TaskResult = BooleanResult.TrueResult
            End If

            SubTitle = Nothing
            iResult = CType(TaskResult, BooleanResult)
            SetStatus(TaskStatusEnum.Finished)

        Catch ex As Exception
            ' On an exception, TaskResult becomes an IntegerResult of 0, while the caller receives
            ' a false BooleanResult carrying the same exception.
            TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            iResult = New BooleanResult(False, ex)
        Finally
            ' Each deletion is wrapped on its own so that a Nothing path (from an early failure)
            ' or a locked file cannot hide the task's result or skip the remaining deletions.
            Try : IO.File.Delete(sTempLogHourMediaFile) : Catch : End Try
            ' The cue path is derived from the MP3 path, the same way it was located above.
            Try : IO.File.Delete(IO.Path.ChangeExtension(sTempLogHourMediaFile, ".cue")) : Catch : End Try
            Try : IO.File.Delete(sTempResizedImage) : Catch : End Try
        End Try

        Return iResult
    End Function

    ''' <summary>
    ''' The Await on a completed task only gives the Async function an await. Preparation stores the
    ''' validated params and requires a database, and only then does it mark the task Prepared.
    ''' </summary>
    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        Await Task.CompletedTask

        Try
            _params = EnsureParamsValid(Of PublishLogHourToMixcloudTaskParams)(params)

            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = "No Myriad database object"}
            End If

            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult

        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Captions reported through Progress, including those from both child tasks, replace the
    ''' subtitle.
    ''' </summary>
    Protected Overrides Sub OnProgressCaptionChanged(sender As Object, e As String)
        SubTitle = e
    End Sub

    ''' <summary>
    ''' The task records no metrics.
    ''' </summary>
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
    End Sub

End Class

#End If
