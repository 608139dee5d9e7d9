Imports System.Threading.Tasks
Imports GaldeLio.Multimedia6

' A media list (a pad) mixed down into one media item.
Partial Public Class MyriadMedia

    ''' <summary>
    ''' Mixes the list in params down (hooks overlapping in hook mode) to a temporary wave file and
    ''' imports that into mediaId, titled ItemTitleOverride where one is given. The item imported is
    ''' left in params.ResultingMediaItem. False when the mixdown or the import fails.
    ''' </summary>
    Public Async Function ImportMediaListMixDownAsync(mediaId As Integer, params As ImportMediaListParams) As Task(Of Boolean)
        If params?.Items Is Nothing OrElse _MyriadDatabase?.DatabaseSettings Is Nothing Then Return False

        ' The mixdown is uncompressed, at the database's own sample rate and channels; the import
        ' converts it to the stored format.
        Dim mixdownFormat As AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
        mixdownFormat.FormatType = AudioFormat.FormatTypeEnum.Wav
        mixdownFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.LinearPCM
        Dim mixdownParams As New MediaList.MixdownParams With {.Filename = GetTempFilename("wav"), .AudioFormat = mixdownFormat,
            .Progress = params.Progress, .HookMode = params.HookMode, .SilentMode = params.SilentMode}
        If params.SetFileTemporaryAttribute Then mixdownParams.DestFileAttributes = IO.FileAttributes.Temporary
        If Not Await Task.Run(Function() params.Items.MixdownToFile(mixdownParams)) Then Return False

        Dim importParams As New ImportMediaFileParams(ImportMediaFileParams.ImportFlags.ReadInformation Or ImportMediaFileParams.ImportFlags.DeleteOriginal) With {
            .Progress = params.Progress, .Settings = params.Settings, .FallbackTitle = params.ItemTitleOverride}
        If params.ItemTitleOverride > "" Then importParams.Settings.ForceItemTitle = params.ItemTitleOverride
        Dim result As ImportMediaFileResult = Await ImportMediaFileAsync(mediaId, mixdownParams.Filename, importParams, params.SilentMode)
        params.ResultingMediaItem = result.MediaItem
        Return result.Success
    End Function

End Class
