Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Multiview
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadSchedule6.SmartRadioAttributes

Partial Public Class SmoothEditWindow
  Inherits System.Windows.Window

#Region "Asynchronous export of audio"

  ' Does the actual audio-writing in a background thread
  ' - allowing a progress bar to be shown while exporting is happening
  Private Async Function ExportSectionToMediaItemAsync() As Task(Of Boolean)

    Dim newMediaId As Integer = DbCoreUIShared.BrowseForMediaId(_MyriadDatabase, _StationId, CurrentUser, Me,
                                                                _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId,
                                                                MediaContentTypesEnum.LiveMixdown)
    If Not _MyriadDatabase.Media.IsMediaIdValid(newMediaId) Then Return False
    ' This is remembered as soon as a valid id is chosen, even if the export stops later.
    _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = newMediaId

    ' The check runs before the item is read or any progress is shown, so a refusal needs no
    ' cleanup.
    If Not DbCoreShared.CanEditMediaItem(newMediaId, _CurrentUser) Then Return False

    Dim arb As MediaItem = _MyriadDatabase.Media.ReadItem(newMediaId, False)
    If arb Is Nothing Then Return False

    DisplayProgressBar("Exporting..")

    ' The user is asked before anything is deleted. Answering No leaves the item and its audio
    ' untouched.
    If arb.TotalLength >= TimeSpan.Zero Then
      If MessageBox.Show($"There is already something in item {newMediaId.ToString}, do you want to overwrite it?",
                         GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) =
         MessageBoxResult.No Then
        HideProgressBar()
        Return False
      End If
      Dim boolResult As BooleanResult = Await _MyriadDatabase.Media.DeleteItemAsync(newMediaId, Nothing, MyriadMedia.WriteMediaItemFlags.MiscFlag2)
      ' A missing result counts as a failure, and the warning then shows an empty message.
      If boolResult Is Nothing OrElse (boolResult?.Result = False) Then
        MessageBox.Show($"{boolResult?.FailOrExceptionMessage()}", GetApplicationTitle(), MessageBoxButton.OK,
                        MessageBoxImage.Warning)
        HideProgressBar()
        Return False
      End If
    End If

    ' From here the item has had its audio deleted and is "empty"

    IsWorking = True
    ' Stop any audio being edited for all 3 wave compnents to avoid Export failing
    If _AxEditor.Status <> PSQAudioEditorStatus.ePsAudioEditorNone Then
      _AxEditor.Stop()
    End If

    Dim exportFileName As String = Nothing
    Dim isExportedAudioMp3 As Boolean = False
    Dim audioFormat As AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
    Select Case audioFormat.FormatType
      Case AudioFormat.FormatTypeEnum.Mp3
        ' We will import as MP3 (Automatically in the Database routine). But left to our own devices we want to 
        ' export MP3 by first writing out in WAV.
        audioFormat = New AudioFormat(AudioFormat.FormatTypeEnum.Pcm, 48000, audioFormat.Channels)
        ' Create new filename for the WAV audio
        exportFileName = GetTempFilename(MultimediaMethods.GetAudioFileExtension(audioFormat.FormatType))
        ' This later adds the ExportedAudioMp3 flag to the import parameters.
        isExportedAudioMp3 = True
      Case Else
        ' Create new filename for the audio
        exportFileName = _MyriadDatabase.Media.GetItemFilename(newMediaId, audioFormat.FormatType)
    End Select

    ' Do the export
    _AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False

    Try
      ' This is reached only when the primary format is Mpeg, because the Mp3 case was already
      ' switched to PCM above. The encoder takes its bitrate, channels and rate from that format.
      If audioFormat.FormatType = AudioFormat.FormatTypeEnum.Mpeg Then
        Dim axLame As New LanviVia.AudioEditor2LameEncClass
        axLame.Bitrate = audioFormat.BitRate
        axLame.Channels = audioFormat.Channels
        axLame.Frequency = audioFormat.SampleRate
        _AxEditor.Editor.FileFormat.SetFormatMP3Ex(axLame)
        _AxEditor.Editor.Save(exportFileName, True, LanviVia.FormatTypeConstants.ePsAudioEditorSaveWAV)
      Else
        _AxEditor.Editor.Save(exportFileName, True)
      End If
    Catch ex As Exception
      ' If an overwrite was confirmed, the item's earlier audio is already deleted by this point.
      ReportError($"Exporting the section of media Item to '{exportFileName}'", ex, False)
      WaveHighlightChanged()
      IsWorking = False
      Return False
    End Try

    ' For example, a source titled "News" gives "Clip of 'News'".
    Dim newItemTitle As String = "Clip of '" & _MediaItem.ItemTitle & "'"

    ' Any item record still present is deleted again before the import. The export stops if that
    ' deletion fails.
    Dim existingItemStatus As MyriadMedia.ReadItemStatusResult = Await _MyriadDatabase.Media.ReadItemStatusAsync(newMediaId, False)
    If existingItemStatus IsNot Nothing Then
      Dim boolResult As Boolean = Await _MyriadDatabase.Media.DeleteItemAsync(newMediaId, Nothing, False)
      If Not boolResult Then
        IsWorking = False
        HideProgressBar()
        Return False
      End If
    End If
    Dim importMediaFileParams As New MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams()
    If isExportedAudioMp3 = True Then
      importMediaFileParams.Flags = importMediaFileParams.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.ExportedAudioMp3
    End If
    ' Import the new audio
    Dim importMediaFileResult As MyriadMedia.ImportMediaFileResult =
        Await _MyriadDatabase.Media.ImportMediaFileAsync(newMediaId, exportFileName, importMediaFileParams, False)
    If importMediaFileResult.Success = False Then
      IsWorking = False
      HideProgressBar()
      Return False
    End If
    Dim readItemResult As MediaItem = _MyriadDatabase.Media.ReadItem(newMediaId, False)
    If readItemResult Is Nothing Then
      IsWorking = False
      HideProgressBar()
      Return False
    End If
    With readItemResult
      .ItemTitle = newItemTitle
      ' Artists are added to whatever the freshly read item already holds, not swapped for it.
      For Each art In _MediaItem.Artists
        Dim artistInfo As New ArtistInfo(art)
        .AddArtist(artistInfo)
      Next
      ' For example, source id 1234 gives "(From media item 1234)".
      .ItemDescription = "(From media item " + _MediaItem.MediaId.ToString() + ")"
    End With
    _MyriadDatabase.Media.WriteItem(readItemResult, MediaItemAdditionalInfoEnum.None, MyriadMedia.WriteMediaItemFlags.MiscFlag10)

    If _CurrentUser IsNot Nothing Then
      _CurrentUser.Preferences.MediaItems.MostRecentNewMediaItemId = newMediaId
    End If
    WaveHighlightChanged()

    IsWorking = False

    Return True

  End Function

#End Region

#Region " INSERT PAD "

  Public Async Sub AudioInsertPadAsync(mixInsert As Boolean)
    ' Audio-Insert is done with an external routine
    ' Export the pad to a WAV file
    ' Insert The WAV file - unlike above, we don't delete the pad file (we didn't create it!)

    DisplayProgressBar("Insert Pad..")

    Dim newFile As String
    Dim exportInProgress As Task(Of Boolean)

    ' Export Pad
    If My.Application.PadMediaListPlayer.MediaList.Items.Count = 0 Then
      HideProgressBar()
      Return
    End If

    newFile = GetTempFilename("wav")
    Dim audioFormat As AudioFormat = _MediaItem.AudioFormat.GetCopy
    audioFormat.FormatType = AudioFormat.FormatTypeEnum.Pcm
    audioFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.Pcm

    _PadInsertInsertInProgress = True

    Dim audioFile As New MediaList.MixdownParams()
    With audioFile
      .Filename = newFile
      .AudioFormat = audioFormat
      .HookMode = My.Application.PadMediaListPlayer.MediaList.HookMode
      .Progress = Progress
    End With
    ' The mixdown runs on a pool thread so the window keeps responding. Its Boolean result decides
    ' whether anything is inserted.
    exportInProgress = Task.Run(Function() My.Application.PadMediaListPlayer.MediaList.MixdownAudio(audioFile))

    Await exportInProgress
    ' The flag is cleared once the mixdown task completes, whatever its result.
    _PadInsertInsertInProgress = False

    ' Now, the file is exported
    If exportInProgress.Result Then
      ' Sanity check to ensure file exists
      If GetFileLength(newFile) <= 0 Then
        HideProgressBar()
        MessageBox.Show(String.Format("The exported Pad Mixdown ({0}) cannot be found", newFile), GetApplicationTitle(),
                        MessageBoxButton.OK, MessageBoxImage.Warning)
        GoTo myExit
      End If
      ' Only an empty title is replaced, and an existing title is kept.
      If _MediaItem.ItemTitle = "" Then _MediaItem.ItemTitle = ("Created from the Pad")
      ' Now insert this new audio into the live layout, by standard audio-insert from a file
      AudioInsertFile(mixInsert, newFile)
      ' Close and remove the temporary file
      Try
        ' Delete errors are ignored, so a temp file that is locked or already gone does not undo
        ' an insert that has already happened.
        System.IO.File.Delete(newFile)
      Catch ex As Exception
      End Try
    Else
      HideProgressBar()
    End If

myExit:
  End Sub

#End Region

End Class
