' Runs an export of one media item from the Myriad database, either to a media file or to a
' transport file, as a task that cannot be cancelled. Callers fill an ExportMediaItemTaskParams
' with the item ID, mode, destination path and an optional audio format. DoPrepareWorkAsync
' validates those params and stores them, and DoTaskWorkAsync later reads that stored copy to
' choose the export call. The params class raises a change notification for each property so a
' view can bind to it, and its audio-format switch creates or clears the format object. Every
' outcome ends as a BooleanResult in TaskResult, and an exception moves the status to Faulted.
Imports System.ComponentModel

Namespace MyriadTasks
    Public Class ExportMediaItemMyriadTask
        Inherits MyriadTaskBase

        ''' <summary>
        ''' DoPrepareWorkAsync sets this, and DoTaskWorkAsync reads it without a null check, so
        ''' running before a successful prepare ends in the Faulted branch.
        ''' </summary>
        Private _params As ExportMediaItemTaskParams 'this is not shared/static, each Task has its own

        Public Sub New(creator As MyriadUser, Database As MyriadDatabase, directory As GaldeLio.Directory6.DirectoryDatabase)
            MyBase.New(creator, Database, directory)
            Title = My.Resources.DatabaseResources.ExportMediaItemText
            CanBeCancelled = False
        End Sub

        Public Overrides Property Params As MyriadTaskParamsBase
            Get
                Return _params
            End Get
            Set(value As MyriadTaskParamsBase)
                ' The notification fires when the stored value is Nothing or differs by Equals, so
                ' replacing it with an equal object raises nothing.
                If _params Is Nothing OrElse Not _params.Equals(value) Then
                    _params = value
                    NotifyPropertyChanged("Params")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Folder shares MediaFile's value, so the two cannot be told apart at run time: a task set
        ''' to Folder takes the MediaFile branch of DoTaskWorkAsync, and IsMediaFileExport reports
        ''' True for it.
        ''' </summary>
        Public Enum ExportModeEnum
            <Description("Export to a Media File")> MediaFile
            <Description("Export to a Transport File")> TransportFile
            ' The task view's name: media files are exported into a folder.
            Folder = MediaFile
        End Enum

        Public Class ExportMediaItemTaskParams
            Inherits MyriadTaskParamsBase

            ''' <summary>
            ''' Defaults to 1 rather than 0, so a params object whose ID is never set targets media
            ''' item 1.
            ''' </summary>
            Private _MediaId As Integer = 1

            Public Property MediaId As Integer
                Get
                    Return _MediaId
                End Get
                Set(value As Integer)
                    If _MediaId.Equals(value) = False Then
                        _MediaId = value
                        NotifyPropertyChanged("MediaId")
                    End If
                End Set
            End Property

            Private _ExportMode As ExportModeEnum = ExportModeEnum.MediaFile

            Public Property ExportMode As ExportModeEnum
                Get
                    Return _ExportMode
                End Get
                Set(value As ExportModeEnum)
                    If _ExportMode.Equals(value) = False Then
                        _ExportMode = value
                        NotifyPropertyChanged("ExportMode")
                        ' IsMediaFileExport is computed from ExportMode and has no setter of its
                        ' own, so its listeners are told about the change here.
                        NotifyPropertyChanged("IsMediaFileExport")
                    End If
                End Set
            End Property

            Private _ExportFilePath As String

            Public Property ExportFilePath As String
                Get
                    Return _ExportFilePath
                End Get
                Set(value As String)
                    ' Because the Nothing test comes first, assigning any value over a Nothing
                    ' path raises a notification, including assigning Nothing again.
                    If _ExportFilePath Is Nothing OrElse _ExportFilePath.Equals(value) = False Then
                        _ExportFilePath = value
                        NotifyPropertyChanged("ExportFilePath")
                    End If
                End Set
            End Property

            Private _UseCustomAudioFormat As Boolean

            ''' <summary>
            ''' If True, use the AudioFormat Property as the new Audio Format. If False, use the existing format for the Media Item, 
            ''' </summary>
            Public Property UseCustomAudioFormat As Boolean
                Get
                    Return _UseCustomAudioFormat
                End Get
                Set(value As Boolean)
                    If _UseCustomAudioFormat.Equals(value) = False Then
                        _UseCustomAudioFormat = value
                        ' Turning the flag on keeps an existing format or creates a default one.
                        ' Turning it off discards the format, so toggling it off and on again
                        ' loses any custom settings.
                        If _UseCustomAudioFormat = True Then
                            If Me.AudioFormat Is Nothing Then
                                Me.AudioFormat = New Multimedia6.AudioFormat
                            End If
                        Else
                            Me.AudioFormat = Nothing
                        End If
                        NotifyPropertyChanged("UseCustomAudioFormat")
                    End If
                End Set
            End Property

            Private _AudioFormat As Multimedia6.AudioFormat

            Public Property AudioFormat As Multimedia6.AudioFormat
                Get
                    Return _AudioFormat
                End Get
                Set(value As Multimedia6.AudioFormat)
                    ' AudioFormat can also be set directly while UseCustomAudioFormat is False.
                    ' DoTaskWorkAsync still passes it for MediaFile exports but ignores it for
                    ' transport files.
                    If _AudioFormat Is Nothing OrElse Not _AudioFormat.Equals(value) Then
                        _AudioFormat = value
                        NotifyPropertyChanged("AudioFormat")
                    End If
                End Set
            End Property

            Public ReadOnly Property IsMediaFileExport As Boolean
                Get
                    Return Me.ExportMode = ExportModeEnum.MediaFile
                End Get
            End Property

        End Class

        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of Common6.BooleanResult)
            ' Awaiting an already-completed task does not yield, so everything up to the transport
            ' export runs synchronously on the caller's thread.
            Await Task.CompletedTask
            SetStatus(TaskStatusEnum.Running)
            SetProgress(0)
            Try
                Dim ETParams As ExportMediaItemTaskParams = _params
                ' Each early exit below reports Finished with a False result rather than Faulted.
                ' Exit Try jumps straight to the Return and skips the success lines.
                If String.IsNullOrWhiteSpace(ETParams.ExportFilePath) Then
                    SetStatus(TaskStatusEnum.Finished)
                    TaskResult = Common6.BooleanResult.FalseResult()
                    Exit Try
                End If
                Dim MediaItem As MyriadMediaEngineCore6.MediaItem = MyriadDatabase.Media.ReadItem(ETParams.MediaId, True)
                If MediaItem Is Nothing Then
                    SetStatus(TaskStatusEnum.Finished)
                    TaskResult = Common6.BooleanResult.FalseResult()
                    Exit Try
                End If
                Select Case ETParams.ExportMode
                    Case ExportModeEnum.MediaFile
                        ' The content check runs before ContentExists is read, and any value other
                        ' than Exists stops the export with a False result.
                        MediaItem.CheckContentExists()
                        If MediaItem.ContentExists <> MyriadCore6.ContentExistsEnum.Exists Then
                            SetStatus(TaskStatusEnum.Finished)
                            TaskResult = Common6.BooleanResult.FalseResult()
                            Exit Try
                        End If
                        Dim ExportParams As New MyriadMedia.ExportFileParams
                        ' This is passed whatever the value of UseCustomAudioFormat, and when that
                        ' flag is False it is normally Nothing because its setter cleared it.
                        ExportParams.AudioFormat = ETParams.AudioFormat
                        ' When the database setting ExportCueSheetInformation is on, the
                        ' UseMyriadAttributes flag is set; otherwise no flags are set.
                        ExportParams.Flags = If(MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation, MyriadMedia.ExportFileParams.ExportFlags.UseMyriadAttributes, CType(0, MyriadMedia.ExportFileParams.ExportFlags))
                        Dim Res As Boolean = MyriadDatabase.Media.ExportMediaFile(ETParams.MediaId, ETParams.ExportFilePath, ExportParams, True)
                        If Not Res Then
                            SetStatus(TaskStatusEnum.Finished)
                            TaskResult = Common6.BooleanResult.FalseResult()
                            Exit Try
                        End If
                    Case ExportModeEnum.TransportFile
                        ' Unlike the media-file branch, this branch makes no content-exists check
                        ' before the export.
                        Dim ExportParams As New MyriadMedia.ExportTransportFileParams
                        If ETParams.UseCustomAudioFormat Then
                            ExportParams.AudioFormat = ETParams.AudioFormat
                        End If
                        Dim Res As Boolean = Await MyriadDatabase.Media.ExportTransportFileAsync(ETParams.MediaId, ETParams.ExportFilePath, ExportParams, True)
                        If Not Res Then
                            SetStatus(TaskStatusEnum.Finished)
                            TaskResult = Common6.BooleanResult.FalseResult()
                            Exit Try
                        End If
                End Select

                ' This line is reached when the chosen branch succeeded. It is also reached when
                ' ExportMode matches neither case, because the Select has no Case Else.
                SetStatus(TaskStatusEnum.Finished)
                TaskResult = Common6.BooleanResult.TrueResult
            Catch ex As Exception
                ' The exception is kept inside the result, and the status becomes Faulted, which
                ' sets it apart from the Finished status of ordinary failures.
                TaskResult = New Common6.BooleanResult(ex)
                SetStatusWithException(TaskStatusEnum.Faulted, ex)
            End Try

            Return TaskResult
        End Function

        Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of Common6.BooleanResult)
            Try
                ' EnsureParamsValid returns the typed params. If it throws, _params keeps its
                ' previous value and the status does not move to Prepared.
                _params = EnsureParamsValid(Of ExportMediaItemTaskParams)(params)
                SetStatus(TaskStatusEnum.Prepared)
                Await Task.CompletedTask

                Return Common6.BooleanResult.TrueResult
            Catch ex As Exception
                Return New Common6.BooleanResult(ex)
            End Try
        End Function

    End Class
End Namespace
