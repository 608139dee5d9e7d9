' Publishes one or more log hours to Mixcloud by chaining two sub-tasks. A mixdown task renders
' the hours to a temporary 320 kbps stereo MP3, and a Mixcloud publish task then uploads it with
' its name, description, picture and tracklist. DoPrepareWorkAsync must run first, because it
' validates the params and builds the MixcloudSettings from the auth token that DoTaskWorkAsync
' later hands to the upload. DoTaskWorkAsync shares its Progress with both sub-tasks and polls
' each one's status until it ends. It deletes its temporary files in Finally.
Imports System.Drawing
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports Newtonsoft.Json


Public Class PublishLogHourToMixcloudMyriadTask
    Inherits MyriadTaskBase

    ''' <summary>
    ''' Passes no user, database or directory to the base constructor, and preparation returns a
    ''' failure result whenever MyriadDatabase is Nothing.
    ''' </summary>
    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        Title = "Publish Log Hour to Mixcloud"
        CanBeCancelled = False
    End Sub

    Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = My.Resources.TaskResources.PublishScheduledLogHourToMixcloudText
        CanBeCancelled = False
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException for any other params type. The notification fires
    ''' only when the value differs or nothing was stored yet.
    ''' </summary>
    Public Overloads Overrides Property Params As MyriadTasks.MyriadTaskParamsBase
        Get
            Return _params
        End Get
        Set(value As MyriadTasks.MyriadTaskParamsBase)
            If _params Is Nothing OrElse Not _params.Equals(value) Then
                _params = DirectCast(value, PublishLogHourToMixcloudTaskParams)
                NotifyPropertyChanged(NameOf(Params))
            End If
        End Set
    End Property
    Private _params As PublishLogHourToMixcloudTaskParams

    Protected Overrides Sub OnProgressCaptionChanged(sender As Object, e As String)
        'when properly instantiated within bootstrapper task manager, this task is subscribed to
        '            the private sub-task manager's progress captionchanged event 
        SubTitle = e
    End Sub


    ''' <summary>
    ''' Adds no props or metrics for this task.
    ''' </summary>
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        'base class override
    End Sub


    ''' <summary>
    ''' PublishSettings and ImageData are public fields, not properties, and Json.NET serialises
    ''' public fields too. They therefore survive the JSON copy made in DoTaskWorkAsync.
    ''' </summary>
    Public Class PublishLogHourToMixcloudTaskParams
        Inherits MyriadTaskParamsWithLogHourDate

        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    NotifyPropertyChanged(NameOf(StationId))
                End If
            End Set
        End Property
        Private _StationId As Integer

        Public Property PublishHourCount As Integer
            Get
                Return _PublishHourCount
            End Get
            Set(value As Integer)
                If Not _PublishHourCount.Equals(value) Then
                    _PublishHourCount = value
                    NotifyPropertyChanged(NameOf(PublishHourCount))
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to two hours, and the mixdown clamps the value with ToRange(1, 3).
        ''' </summary>
        Private _PublishHourCount As Integer = 2

        Public Property MixcloudAuthToken As String
            Get
                Return _MixcloudAuthToken
            End Get
            Set(value As String)
                ' The Nothing check means the first assignment always notifies, even when the new
                ' value is also Nothing.
                If _MixcloudAuthToken Is Nothing OrElse Not _MixcloudAuthToken.Equals(value) Then
                    _MixcloudAuthToken = value
                    NotifyPropertyChanged(NameOf(MixcloudAuthToken))
                End If
            End Set
        End Property
        Private _MixcloudAuthToken As String

        Public Property PublishItem As Publishing6.Mixcloud.MixcloudUpload

        Public PublishSettings As Publishing6.Mixcloud.MixcloudSettings

        Public ImageData() As Byte

        Public Property IncludeTracklist As Boolean
            Get
                Return _IncludeTracklist
            End Get
            Set(value As Boolean)
                If Not _IncludeTracklist.Equals(value) Then
                    _IncludeTracklist = value
                    NotifyPropertyChanged(NameOf(IncludeTracklist))
                End If
            End Set
        End Property
        Private _IncludeTracklist As Boolean

    End Class

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)

        ' Keeps the method awaitable even though it has no other Await.
        Await Task.CompletedTask

        Try
            _params = EnsureParamsValid(Of PublishLogHourToMixcloudTaskParams)(params)

            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) _
                With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If

            If String.IsNullOrWhiteSpace(_params.MixcloudAuthToken) Then
                Return New BooleanResult(False) _
                With {.FailMessage = My.Resources.TaskResources.NotLoggedInToMixcloudText}
            End If

            _params.ResolveLogHourDate()

            ' The settings carry only the access token. If preparation is skipped, PublishSettings
            ' stays Nothing and the upload params get no token.
            Dim pub As Publishing6.Mixcloud.MixcloudSettings = New Publishing6.Mixcloud.MixcloudSettings _
                With {
                .AccessToken = _params.MixcloudAuthToken
                }

            _params.PublishSettings = pub

            SetStatus(TaskStatusEnum.Prepared)
            Return BooleanResult.TrueResult
        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        End Try

    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

        Dim result As BooleanResult
        ' These are declared outside Try so Finally can delete the files. Either may still be
        ' Nothing if the work fails early; the delete error is then swallowed.
        Dim audiofilepath As String = Nothing
        Dim imagePath As String = Nothing

        SetStatus(TaskStatusEnum.Running)
        SubTitle = My.Resources.TaskResources.MixingLogItemsEllipsisText

        Try
            'make the audio mixdown
            Dim audioTask = New LogHourMixdownMyriadTask(MyriadUser, MyriadDatabase, DirectoryDatabase) With {.Progress = Progress}
            Dim audioParams = New LogHourMixdownMyriadTask.LogHourMixdownTaskParams With {
                .LogHourStartUtc = _params.LogHourStartUtc,
                .NumberOfHours = _params.PublishHourCount.ToRange(1, 3),
                .StationId = _params.StationId,
                .AudioFormat = New Multimedia6.AudioFormat(Multimedia6.AudioFormat.FormatTypeEnum.Mp3, Multimedia6.AudioFormat.SamplerateEnum._44100, Multimedia6.AudioFormat.ChannelsEnum.Stereo, Multimedia6.AudioFormat.BitRateEnum._320),
                .DestinationType = LogHourMixdownMyriadTask.DestinationTypeEnum.File
            }
            audiofilepath = GetTempFilename(".mp3")
            audioParams.Filepath = audiofilepath

            ' Any sub-task failure is turned into an exception so the outer Catch faults this
            ' task.
            result = Await audioTask.PrepareTaskAsync(audioParams, TaskManager)
            If Not result.Result Then Throw New InvalidOperationException(result.FailOrExceptionMessage)

            'and start it, then wait
            result = audioTask.StartTask
            If Not result.Result Then Throw New InvalidOperationException(result.FailOrExceptionMessage)

            ' Polls every 100 ms with no timeout, so this task waits as long as the mixdown runs.
            Do Until {TaskStatusEnum.Faulted, TaskStatusEnum.Finished, TaskStatusEnum.Cancelled}.Contains(audioTask.Status)
                Await Task.Delay(100)
            Loop

            ' Failure is judged by a non-empty message, not by status. An ended mixdown with no
            ' message counts as success.
            If audioTask.TaskResult.FailOrExceptionMessage > "" Then Throw New InvalidOperationException(audioTask.TaskResult.FailOrExceptionMessage)

            'make the publish item
            SubTitle = My.Resources.TaskResources.UploadingToMixcloudEllipsisText

            Dim mixCloudTask = New PublishItemToMixcloudMyriadTask(MyriadUser, MyriadDatabase, DirectoryDatabase) With {.Progress = Progress}
            ' The JSON round trip makes a deep copy, so edits to PublishItem below do not alter
            ' this task's own _params. If PublishItem is Nothing, the next line throws and the
            ' task faults.
            Dim mixCloudParams = JsonConvert.DeserializeObject(Of PublishLogHourToMixcloudTaskParams)(JsonConvert.SerializeObject(_params))
            Dim mixCloudTaskParams = New PublishItemToMixcloudMyriadTask.PublishItemToMixcloudTaskParams With {
                .PublishSettings = mixCloudParams.PublishSettings,
                .MixcloudAuthToken = mixCloudParams.PublishSettings?.AccessToken,
                .SourceType = PublishItemToMixcloudMyriadTask.SourceTypeEnum.File
            }
            Dim publishItem = mixCloudParams.PublishItem
            publishItem.AudioFile = audioParams.Filepath
            ' Supplied image bytes take precedence over any stored picture path.
            If mixCloudParams.ImageData IsNot Nothing Then
                'write out a cached image just for this
                Try
                    ' The bytes are decoded and re-saved as PNG. The file is used only if its size
                    ' is from 1 to 10485760 bytes. Any decode or save error is swallowed, leaving
                    ' PictureFilename as it came from the params.
                    Using ms As New IO.MemoryStream(mixCloudParams.ImageData)
                        Using img = Image.FromStream(ms)
                            imagePath = GetTempFilename(".png")
                            img.Save(imagePath, System.Drawing.Imaging.ImageFormat.Png)

                            If New IO.FileInfo(imagePath).Length.IsInRange(1, 10485760) Then
                                publishItem.PictureFilename = imagePath
                            End If

                        End Using
                    End Using
                Catch ex As Exception
                End Try
            ElseIf publishItem.PictureFilename > "" Then
                'correct the picture path if it's a relative path
                Try
                    ' Paths starting with "\\" or with a drive colon such as "C:\x.png" are
                    ' cleared. Others, such as "images\show.png", are combined with the database
                    ' data folder and cleared if that file is missing. Values of one or two
                    ' characters are left unchanged.
                    Dim pic = If(publishItem.PictureFilename, "")
                    If pic.Length > 2 Then
                        If pic.StartsWith("\\", StringComparison.InvariantCultureIgnoreCase) OrElse (pic.Substring(1, 1) = ":") Then
                            publishItem.PictureFilename = ""
                        Else
                            publishItem.PictureFilename = IO.Path.Combine(If(MyriadDatabase?.FileLocations?.Data, ""), pic)
                            If Not CheckFileExists(publishItem.PictureFilename) Then
                                publishItem.PictureFilename = ""
                            End If
                        End If
                    End If
                Catch ex As Exception
                    publishItem.PictureFilename = ""
                End Try
            End If

            ' The cue sheet sits beside the MP3 under the same name with a .cue extension. When
            ' this setting is on, it is deleted afterwards whether or not it was read.
            If MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then
                Dim cueName = IO.Path.ChangeExtension(audiofilepath, ".cue")
                ' A tracklist is built only if one was requested, the item has no sections of its
                ' own, and the cue file is non-empty.
                If mixCloudParams.IncludeTracklist AndAlso Not publishItem.HasSections AndAlso GetFileLength(cueName) > 0 Then
                    'from the cue sheet
                    Dim cueItems = Await CueFileReader.ReadItemsAsync(cueName)
                    If cueItems?.Result IsNot Nothing Then
                        For Each item In cueItems.Result
                            ' Multiple artists are joined with ", ". Blank titles and artists fall
                            ' back to the unknown-title and unknown-artist resource texts.
                            Dim section As New GaldeLio.Publishing6.Mixcloud.MixcloudUploadSection With {
                                .TrackTitle = item.ItemTitle,
                                .ArtistName = Join(item.Artists.ToArray, ", "),
                                .StartTime = item.Start
                            }
                            If String.IsNullOrWhiteSpace(section.TrackTitle) Then section.TrackTitle = My.Resources.TaskResources.UnknownTitleText
                            If String.IsNullOrWhiteSpace(section.ArtistName) Then section.ArtistName = My.Resources.TaskResources.UnknownArtistText
                            section.IsChapter = False
                            publishItem.Sections.Add(section)
                        Next
                    End If
                End If
                Try : IO.File.Delete(cueName) : Catch ex As Exception : End Try
            End If

            ' publishItem is the same object as mixCloudParams.PublishItem, so the name and
            ' description rewrites below still reach the upload params.
            mixCloudTaskParams.PublishItem = publishItem
            mixCloudTaskParams.PublishSettings = mixCloudParams.PublishSettings

            ' The end time is the last second of the mixed span. For example, a 10:00 start with
            ' NumberOfHours 2 gives 11:59:59.
            Dim endUtc As Date = mixCloudParams.LogHourStartUtc.AddHours(audioParams.NumberOfHours).AddSeconds(-1)
            mixCloudParams.PublishItem.Name = MyriadTaskStorage.ProcessTaskString(mixCloudParams.PublishItem.Name, mixCloudParams.LogHourStartUtc, endUtc, Nothing, publishItem.AudioFile, False)
            mixCloudParams.PublishItem.Description = MyriadTaskStorage.ProcessTaskString(mixCloudParams.PublishItem.Description, mixCloudParams.LogHourStartUtc, endUtc, Nothing, publishItem.AudioFile, False)

            result = Await mixCloudTask.PrepareTaskAsync(mixCloudTaskParams, TaskManager)
            If Not result.Result Then Throw New InvalidOperationException(result.FailOrExceptionMessage)

            'and start it, then wait
            mixCloudTask.StartTask()
            Do Until {TaskStatusEnum.Faulted, TaskStatusEnum.Finished, TaskStatusEnum.Cancelled}.Contains(mixCloudTask.Status)
                Await Task.Delay(100)
            Loop
            ' Only Faulted maps to a false result, so a cancelled upload is reported as success.
            If mixCloudTask.Status = TaskStatusEnum.Faulted Then
                TaskResult = BooleanResult.FalseResult
            Else
                TaskResult = BooleanResult.TrueResult
            End If
            SubTitle = Nothing
            result = CType(TaskResult, BooleanResult)
            SetStatus(TaskStatusEnum.Finished)
            Return result

        Catch ex As Exception 'on failure
            TaskResult = New IntegerResult(0, ex)
            SetStatusWithException(TaskStatusEnum.Faulted, ex)
            Return New BooleanResult(False, ex)
        Finally
            ' Runs on success and failure alike. Delete errors, including a Nothing path, are
            ' ignored.
            Try : IO.File.Delete(audiofilepath) : Catch ex As Exception : End Try
            Try : IO.File.Delete(imagePath) : Catch ex As Exception : End Try
        End Try

    End Function

End Class
