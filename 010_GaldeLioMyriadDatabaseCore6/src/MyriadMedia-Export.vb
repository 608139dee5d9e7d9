Imports System.IO
Imports System.IO.Compression
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Exports a media item's audio to a file: a copy of its media file, or a conversion when params.AudioFormat is
    ''' set. UseMyriadAttributes writes the item's information into the exported file and, with ExportCueFile, its
    ''' now playing items into a .cue file beside it.
    ''' </summary>
    ''' <returns>False when the item or its media file can't be found, or the export fails or is cancelled.</returns>
    Public Function ExportMediaFile(mediaId As Integer, exportFilename As String, params As ExportFileParams, Optional silentMode As Boolean = False) As Boolean
        If params Is Nothing Then params = New ExportFileParams
        Dim progress As ProgressItem = Nothing
        Try
            Dim item As MediaItem = If(params.Item, ReadItem(mediaId, 0, MediaItemAdditionalInfoEnum.All, False, silentMode))
            If item Is Nothing Then Return False
            Dim sourceFilename As String = item.MediaLocation
            If String.IsNullOrWhiteSpace(sourceFilename) OrElse Not File.Exists(sourceFilename) Then sourceFilename = ReadItemLocation(mediaId, DataLocations.LocationTypeEnum.Primary, silentMode)
            If String.IsNullOrWhiteSpace(sourceFilename) OrElse Not File.Exists(sourceFilename) Then Return False
            If String.Equals(Path.GetFullPath(sourceFilename), Path.GetFullPath(exportFilename), StringComparison.OrdinalIgnoreCase) Then Return False

            Dim previewEventArgs As New MyriadMediaPreviewActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.ExportMediaFile) With {.ParamString = exportFilename}
            If (params.Flags And ExportFileParams.ExportFlags.PreventCallbacks) = 0 Then
                RaiseEvent PreviewActionEvent(Me, previewEventArgs)
                If previewEventArgs.Cancel Then Return False
            End If

            If params.Progress IsNot Nothing Then
                progress = New ProgressItem(String.Format(My.Resources.BackupResources.ExportingMediaValueEllipsisText, item.ToString))
                params.Progress.AddAction(progress)
            End If

            If params.AudioFormat Is Nothing Then
                File.Copy(sourceFilename, exportFilename, True)
                ' the media store's read-only or temporary attributes don't go with the export
                File.SetAttributes(exportFilename, FileAttributes.Normal)
            Else
                Using copier As New CopyAudioFileNAudio(False)
                    If copier.CopyAudioFile(sourceFilename, exportFilename, New CopyAudioFileParams With {.DestinationFormat = params.AudioFormat}, silentMode) <> CopyResultEnum.None Then
                        ___BRDebug.Append(String.Format(My.Resources.DatabaseResources.ErrorExportingMediaItemValueErrorText, mediaId, copier.GetLastErrorDescription), DebugMode.Database, DebugIndent.None)
                        If progress IsNot Nothing Then progress.Success = ProgressItem.SuccessEnum.Failed
                        Return False
                    End If
                End Using
            End If
            If progress IsNot Nothing Then progress.Progress = 50

            If (params.Flags And ExportFileParams.ExportFlags.UseMyriadAttributes) <> 0 Then item.WriteToFile(exportFilename, silentMode)
            If (params.Flags And (ExportFileParams.ExportFlags.UseMyriadAttributes Or ExportFileParams.ExportFlags.ExportCueFile)) <> 0 AndAlso item.NowPlayingItems IsNot Nothing AndAlso item.NowPlayingItems.Any Then
                WriteNowPlayingToCueFile(Path.ChangeExtension(exportFilename, "cue"), _MyriadDatabase.DatabaseSettings.Media.ExportCueSheetFileFormat,
                                         Path.GetExtension(exportFilename).TrimStart("."c), item.ItemTitle, If(item.Artists?.FirstOrDefault()?.ArtistName, ""), item.NowPlayingItems)
            End If

            If progress IsNot Nothing Then
                progress.Progress = 100
                progress.Success = ProgressItem.SuccessEnum.Success
            End If
            If (params.Flags And ExportFileParams.ExportFlags.PreventCallbacks) = 0 Then RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(previewEventArgs))
            Return True

        Catch ex As Exception
            If progress IsNot Nothing Then progress.Success = ProgressItem.SuccessEnum.Failed
            ReportError(String.Format(My.Resources.DatabaseResources.ErrorExportingMediaItemValueErrorText, mediaId, exportFilename), ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports a media item as a transport file, the zip that ImportTransportFileAsync reads: a folder named after
    ''' the item's file title holding its audio file (with the item's information written into it), its .cue file
    ''' and params.ExtraFiles. An item with no audio gets its information as a mediaItem .xml file in the folder
    ''' instead, which imports as a header-only item.
    ''' </summary>
    Public Async Function ExportTransportFileAsync(mediaId As Integer, transportFilename As String, params As ExportTransportFileParams, Optional silentMode As Boolean = False) As Task(Of Boolean)
        If params Is Nothing Then params = New ExportTransportFileParams
        Dim workingFolder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Try
            Dim item As MediaItem = If(params.Item, Await Task.Run(Function() ReadItem(mediaId, 0, MediaItemAdditionalInfoEnum.All, False, silentMode)))
            If item Is Nothing Then Return False

            Dim previewEventArgs As New MyriadMediaPreviewActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.ExportTransportFile) With {.ParamString = transportFilename}
            If (params.Flags And ExportFileParams.ExportFlags.PreventCallbacks) = 0 Then
                RaiseEvent PreviewActionEvent(Me, previewEventArgs)
                If previewEventArgs.Cancel Then Return False
            End If

            Dim fileTitle As String = GetMediaItemFileTitle(mediaId)
            Directory.CreateDirectory(workingFolder)
            item.CheckContentExists()
            If item.ContentExists = ContentExistsEnum.Exists Then
                Dim extension As String = If(params.AudioFormat Is Nothing, Path.GetExtension(item.MediaLocation), "." & MultimediaMethods.GetAudioFileExtension(params.AudioFormat.FormatType))
                Dim exportParams As New ExportFileParams With {
                    .Item = item,
                    .AudioFormat = params.AudioFormat,
                    .Progress = params.Progress,
                    .Flags = params.Flags Or ExportFileParams.ExportFlags.UseMyriadAttributes Or ExportFileParams.ExportFlags.PreventCallbacks}
                Dim audioFilename As String = Path.Combine(workingFolder, fileTitle & extension)
                If Not Await Task.Run(Function() ExportMediaFile(mediaId, audioFilename, exportParams, silentMode)) Then Return False
            Else
                item.Xml(FieldContentsTypeEnum.DeLocalised).Save(Path.Combine(workingFolder, fileTitle & ".xml"))
            End If
            For Each extraFile As String In If(params.ExtraFiles, New String() {})
                If File.Exists(extraFile) Then File.Copy(extraFile, Path.Combine(workingFolder, Path.GetFileName(extraFile)), True)
            Next

            If File.Exists(transportFilename) Then File.Delete(transportFilename)
            Dim level As CompressionLevel = If(params.CompressionLevel, CompressionLevel.Optimal)
            Await Task.Run(Sub()
                               Using zipArchive = ZipFile.Open(transportFilename, ZipArchiveMode.Create)
                                   For Each filename In Directory.GetFiles(workingFolder)
                                       zipArchive.CreateEntryFromFile(filename, fileTitle & "/" & Path.GetFileName(filename), level)
                                   Next
                               End Using
                           End Sub)

            If (params.Flags And ExportFileParams.ExportFlags.PreventCallbacks) = 0 Then RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(previewEventArgs))
            Return True

        Catch ex As Exception
            ReportError(String.Format(My.Resources.BackupResources.ErrorExportingTransportFileMediaIdText, mediaId), ex, silentMode, False)
            Return False
        Finally
            Try
                If Directory.Exists(workingFolder) Then Directory.Delete(workingFolder, True)
            Catch ex As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' ExportTransportFileAsync for synchronous callers (run it off the UI thread).
    ''' </summary>
    Public Function ExportTransportFile(mediaId As Integer, transportFilename As String, params As ExportTransportFileParams, Optional silentMode As Boolean = False) As Boolean
        Return Task.Run(Function() ExportTransportFileAsync(mediaId, transportFilename, params, silentMode)).Result
    End Function

End Class
