' Runs a background task that uploads one audio item to Mixcloud. DoPrepareWorkAsync validates the
' parameters, turns the Mixcloud access token into the MixcloudSettings stored back on those
' parameters, and marks the task Prepared; DoTaskWorkAsync relies on those settings being set. For
' a media-item source, DoTaskWorkAsync loads the item, fills in the upload's audio file and
' picture, expands the name and description, checks authorisation, then hands the upload to
' MixcloudPublisher with the task's own progress object. Progress captions flow back into
' SubTitle, and any failure ends in Faulted status with the exception kept as TaskResult.
Imports System.IO
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.Mixcloud
Public Class PublishItemToMixcloudMyriadTask
    Inherits MyriadTaskBase

    <Obsolete("Should you be using the overload that takes a database object?", False)>
    Sub New()
        'note this constructor of a task should only be used for DESERIALISING from the database
        Me.Title = "Publish Media Item to Mixcloud"
        Me.CanBeCancelled = False
    End Sub
    ''' <summary>
    ''' Passes creator, database and directory to the base, which is what gives DoPrepareWorkAsync a
    ''' MyriadDatabase to check; the title comes from resources.
    ''' </summary>
    Public Sub New(ByVal creator As MyriadUser, ByVal database As MyriadDatabase, ByVal directory As Directory6.DirectoryDatabase)
        'use this constructor to construct a task you will execute (ie not just deserialise)
        MyBase.New(creator, database, directory)
        Me.Title = My.Resources.TaskResources.PublishMediaItemToMixcloudText
        Me.CanBeCancelled = False
    End Sub

    Private _Params As PublishItemToMixcloudTaskParams
    Public Overrides Property Params As MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(value As MyriadTaskParamsBase)
            ' A value that is not a PublishItemToMixcloudTaskParams makes DirectCast throw, so
            ' only this task's own parameter type can be assigned.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = DirectCast(value, PublishItemToMixcloudTaskParams)
                Me.NotifyPropertyChanged("Params")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MediaItem loads audio and artwork from the database by MediaId; File has no branch in
    ''' DoTaskWorkAsync, so the upload's own AudioFile and PictureFilename are used unchanged.
    ''' </summary>
    Public Enum SourceTypeEnum
        MediaItem
        File
    End Enum

    ''' <summary>
    ''' Each setter raises a change notification only when the value differs; the reference-typed
    ''' ones also treat a current Nothing as a change.
    ''' </summary>
    Public Class PublishItemToMixcloudTaskParams
        Inherits MyriadTaskParamsBase
        Private _MediaId As Integer
        Private _PublishItem As MixcloudUpload
        Private _PublishSettings As MixcloudSettings
        Private _SourceType As SourceTypeEnum
        Private _MixcloudAuthToken As String
        Public Property MediaId As Integer
            Get
                Return _MediaId
            End Get
            Set(ByVal value As Integer)
                If Not _MediaId.Equals(value) Then
                    _MediaId = value
                    NotifyPropertyChanged("MediaId")
                End If
            End Set
        End Property

        Public Property PublishItem As MixcloudUpload
            Get
                Return _PublishItem
            End Get
            Set(value As MixcloudUpload)
                If _PublishItem Is Nothing OrElse Not _PublishItem.Equals(value) Then
                    _PublishItem = value
                    Me.NotifyPropertyChanged("PublishItem")
                End If
            End Set
        End Property

        Public Property PublishSettings As MixcloudSettings
            Get
                Return _PublishSettings
            End Get
            Set(value As MixcloudSettings)
                If _PublishSettings Is Nothing OrElse Not _PublishSettings.Equals(value) Then
                    _PublishSettings = value
                    Me.NotifyPropertyChanged("PublishSettings")
                End If
            End Set
        End Property
        Public Property SourceType As SourceTypeEnum
            Get
                Return _SourceType
            End Get
            Set(ByVal value As SourceTypeEnum)
                If Not _SourceType.Equals(value) Then
                    _SourceType = value
                    NotifyPropertyChanged("SourceType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Must be non-blank by the time DoPrepareWorkAsync runs, which copies it into
        ''' PublishSettings.AccessToken.
        ''' </summary>
        Public Property MixcloudAuthToken As String
            Get
                Return _MixcloudAuthToken
            End Get
            Set(value As String)
                If _MixcloudAuthToken Is Nothing OrElse Not _MixcloudAuthToken.Equals(value) Then
                    _MixcloudAuthToken = value
                    Me.NotifyPropertyChanged("MixcloudAuthToken")
                End If
            End Set
        End Property
    End Class

    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of BooleanResult)
        DebugMode.EnterMethod2("", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\PublishItemToMixcloudMyriadTask.vb", 133)
        ' Makes the method asynchronous without any real awaited work; all checks below run
        ' synchronously.
        Await Task.CompletedTask
        'If the task has any work that needs doing before it can be confirmed to run, do it here
        'it can then set a status of:
        ' Prepared, Waiting (if conditions are not yet met) or Faulted (with some data in its Params that describes the issue(s))
        Try
            'check any user input parameters - esp whether it has enough (or contradictory) data to run.
            _Params = EnsureParamsValid(Of PublishItemToMixcloudTaskParams)(params)
            ' The checks run in this order and return at the first failure; these early returns
            ' leave the status unchanged, and only an exception sets Faulted.
            If _Params.PublishItem Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.InvalidPublishItemTypeText}
            End If
            If MyriadDatabase Is Nothing Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
            End If
            If String.IsNullOrWhiteSpace(_Params.MixcloudAuthToken) Then
                Return New BooleanResult(False) With {.FailMessage = My.Resources.TaskResources.NotLoggedInToMixcloudText}
            End If
            ' The settings are rebuilt from the token on every prepare, replacing any
            ' PublishSettings supplied by the caller.
            Dim cfg As New MixcloudSettings With {.AccessToken = _Params.MixcloudAuthToken}
            _Params.PublishSettings = cfg
            SetStatus(TaskStatusEnum.Prepared)

            Return BooleanResult.TrueResult
        Catch ex As Exception
            SetStatus(TaskStatusEnum.Faulted)
            Return New BooleanResult(ex)
        Finally
            DebugMode.ExitMethod2("", "DoPrepareWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\PublishItemToMixcloudMyriadTask.vb", 169)
        End Try
    End Function

    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
        DebugMode.EnterMethod2("", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\PublishItemToMixcloudMyriadTask.vb", 176)
        SetStatus(TaskStatusEnum.Running)
        'Process The Task here
        Dim result As BooleanResult
        Try
            ' The rest of the method reads and edits ps, not _Params; pi is the same object as
            ' ps.PublishItem, so changes through pi are seen when ps.PublishItem is published.
            Dim ps = CloneObject.CloneEx(_Params)
            Dim pi = ps.PublishItem
            Dim itm As MyriadMediaEngineCore6.MediaItem = Nothing
            Select Case ps.SourceType
                Case PublishItemToMixcloudMyriadTask.SourceTypeEnum.MediaItem

                    'load the media item
                    itm = MyriadDatabase.Media.ReadItem(ps.MediaId, True)
                    If itm Is Nothing Then
                        Throw New Exception(String.Format(My.Resources.TaskResources.MediaItem0NotFoundText, ps.MediaId))
                    End If
                    itm.CheckContentExists()
                    ' Both the item record and its content must exist, and only Audio or LiveTrack
                    ' content is accepted.
                    If itm.ContentExists <> ContentExistsEnum.Both Then
                        Throw New Exception(String.Format(My.Resources.DatabaseResources.MediaItem0IsEmptyText, ps.MediaId))
                    End If
                    If itm.ContentType <> MediaContentTypesEnum.Audio AndAlso itm.ContentType <> MediaContentTypesEnum.LiveTrack Then
                        Throw New Exception(String.Format(My.Resources.TaskResources.MediaItem0NotAnAudioFileText, ps.MediaId))
                    End If
                    ' The audio file is always taken from the network location, overwriting any
                    ' AudioFile set in the parameters.
                    pi.AudioFile = MyriadDatabase.Media.ReadItemLocation(ps.MediaId, DataLocations.LocationTypeEnum.Network,
                                                                             True)
                    Dim files As List(Of String) = MyriadDatabase.Media.GetMediaItemFiles(ps.MediaId, DataLocations.LocationTypeEnum.Network,
                                                                                             True)

                    ' A caller-supplied picture name is kept only if it is relative and exists
                    ' under the database data folder. Example: "C:\art.jpg" or "\\srv\art.jpg" is
                    ' cleared, "images\art.jpg" becomes DataFolder\images\art.jpg, and is cleared
                    ' if missing. A name of two characters or fewer is left as is.
                    If pi.PictureFilename > "" Then
                        'probably a value from the bulletin/cart
                        Try
                            Dim n As String = If(pi.PictureFilename, "")
                            If n.Length > 2 Then
                                If n.StartsWith("\\", StringComparison.InvariantCultureIgnoreCase) OrElse n.Substring(1, 1) = ":" Then
                                    pi.PictureFilename = ""
                                Else
                                    pi.PictureFilename = Path.Combine(If(MyriadDatabase?.FileLocations?.Data, ""), n)
                                    If Not CheckFileExists(pi.PictureFilename) Then
                                        pi.PictureFilename = ""
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            pi.PictureFilename = ""
                        End Try
                    Else

                        ' Without a supplied picture, the first image file present in the item's
                        ' file list wins, in the order StretchToFitSquare, CropSquare,
                        ' CropThumbnail; if none is present PictureFilename stays empty.
                        Dim vertfilename As String = MyriadDatabase.Media.GetMediaItemImageFilename(ps.MediaId, DataLocations.LocationTypeEnum.Network, 1, MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.StretchToFitSquare)
                        If files.Contains(vertfilename) Then
                            pi.PictureFilename = vertfilename
                        Else
                            Dim mainfilename As String = MyriadDatabase.Media.GetMediaItemImageFilename(ps.MediaId, DataLocations.LocationTypeEnum.Network, 1, MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.CropSquare)
                            If files.Contains(mainfilename) Then
                                pi.PictureFilename = mainfilename
                            Else
                                Dim thumbfilename As String = MyriadDatabase.Media.GetMediaItemImageFilename(ps.MediaId, DataLocations.LocationTypeEnum.Network, 1, MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.CropThumbnail)
                                If files.Contains(thumbfilename) Then
                                    pi.PictureFilename = thumbfilename
                                End If
                            End If
                        End If
                    End If
            End Select
            ' Expands Name and Description with the loaded item (Nothing for File sources) and the
            ' chosen audio file.
            ps.PublishItem.Name = MyriadTaskStorage.ProcessTaskString(ps.PublishItem.Name, Nothing, Nothing, itm, pi.AudioFile, False)
            ps.PublishItem.Description = MyriadTaskStorage.ProcessTaskString(ps.PublishItem.Description, Nothing, Nothing, itm, pi.AudioFile, False)
            'Set any extra items in the publish object not already set by the parameters here

            Dim Pub As New MixcloudPublisher(ps.PublishSettings)

            ' An authorisation failure is thrown rather than returned so it goes through the same
            ' Faulted handling as other errors.
            Dim check = Await Pub.CheckIsAuthorisedAsync
            If Not check.Result Then Throw New Exception(My.Resources.TaskResources.MixcloudAuthorisationFailedText)

            ' Sharing the task's progress object lets the publisher's caption changes reach
            ' OnProgressCaptionChanged and so SubTitle; SubTitle is cleared once publishing
            ' returns.
            Pub.Progress = Me.Progress
            result = Await Pub.PublishItemAsync(DirectCast(ps.PublishItem, IPublishable))
            Me.SubTitle = Nothing
            Me.TaskResult = result

            ' Finished is set even when the publisher's result reports failure, since that result
            ' is stored rather than checked.
            Me.SetStatus(TaskStatusEnum.Finished)
        Catch ex As Exception
            ' Every exception in the work is caught here and turned into a False result plus
            ' Faulted status; nothing is rethrown to the caller.
            Me.TaskResult = New IntegerResult(0, ex)
            Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
            result = New BooleanResult(False, ex)
        Finally
            DebugMode.ExitMethod2("", "DoTaskWorkAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MyriadTasks\Tasks\PublishItemToMixcloudMyriadTask.vb", 279)
        End Try
        ' result is assigned either from the publisher or in the catch block, so it is set on
        ' every path that reaches here.
        Return result
    End Function


    Protected Overrides Sub OnProgressCaptionChanged(sender As Object, e As String)
        Me.SubTitle = e
    End Sub

    ''' <summary>
    ''' Adds nothing, so this task contributes no extra properties or metrics to performance
    ''' monitoring.
    ''' </summary>
    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        'add any public propeties to the metrics dictionaries which you want to be included in performance monitoring
    End Sub
End Class
