' Handles two audio hand-offs for the edit window: writing the editor's current audio into a media
' item the user picks, and inserting a mixdown of the pad's media list into the edited audio. The
' export runs in this order: browse, permission check, overwrite confirmation and delete, editor
' save to a file, import of that file into the chosen id, then a rewrite of the new item's title,
' artists and description from the source item. The progress bar is shown before the long steps,
' and IsWorking brackets the save and import. The pad insert mixes down on a worker thread into a
' temporary wav while _PadInsertInsertInProgress is set, hands that file to AudioInsertFile, then
' deletes it.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources

Partial Public Class SmoothEditWindow
    Inherits Window

#Region " Private methods "

    ''' <summary>
    ''' Returns True only when the file was saved and imported into the chosen id. An invalid id, a
    ''' refused permission, a declined overwrite or a failed step each return False. The outer Try
    ''' turns any unexpected exception into False after clearing IsWorking and hiding the progress
    ''' bar.
    ''' </summary>
    Private Async Function ExportSectionToMediaItemAsync() As Task(Of Boolean)
        Dim newMediaItemId As Integer

        Try
            ' The browser starts at the last browsed id. The returned id is validated before it is
            ' stored back, so an invalid choice is never remembered and never exported to.
            newMediaItemId = DBCoreUIShared.BrowseForMediaId(CType(_MyriadDatabase, MyriadDatabaseBase), _StationId, CurrentUser, Me, _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId, MediaContentTypesEnum.Track)
            If _MyriadDatabase.Media.IsMediaIdValid(newMediaItemId) = False Then
                Return False
            End If
            _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = newMediaItemId
            If DBCoreShared.CanEditMediaItem(newMediaItemId, _CurrentUser) = False Then
                Return False
            End If

            'check for media item
            Dim newMediaItem As MediaItem = _MyriadDatabase.Media.ReadItem(newMediaItemId, False)
            If newMediaItem Is Nothing Then
                Return False
            End If

            'prepare order
            DisplayProgressBar(PlayoutStringResources.ExportingText)

            ' When this branch runs, the user must confirm the overwrite. No is the default
            ' button, so pressing Enter keeps the existing item. On Yes the item is deleted
            ' without saving related data, and a null or failed delete result shows its message
            ' and stops the export.
            If newMediaItem.TotalLength >= TimeSpan.Zero Then
                Dim msgboxResult As MessageBoxResult
                msgboxResult = MessageBox.Show(String.Format(PlayoutStringResources.AlreadySomethingInItemValueOverwriteItPromptText, newMediaItemId.ToString), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) 'yes / no
                If msgboxResult = MessageBoxResult.No Then
                    HideProgressBar()
                    Return False
                End If

                Dim deleteResult As BooleanResult = Await _MyriadDatabase.Media.DeleteItemAsync(newMediaItemId, Nothing, New MyriadDatabaseCore6.Media.DeleteItemParams(MyriadDatabaseCore6.MyriadMedia.WriteMediaItemFlags.DoNotSaveRelatedData))
                If deleteResult Is Nothing OrElse deleteResult?.Result = False Then
                    MessageBox.Show($"{deleteResult?.FailOrExceptionMessage}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                    HideProgressBar()
                    Return False
                End If
            End If

            IsWorking = True

            ' The editor is stopped before Save so that it releases its file.
            If _AxEditor.Status <> MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Stopped Then _AxEditor.Stop() 'to release file
            'do the copy

            Dim filename As String = Nothing
            Dim requestTempExportFile As Boolean = False

            ' The primary format decides where the save goes. A specific format saves straight to
            ' the item's own filename for that format. The any-original case saves a 48000 Hz wav,
            ' keeping the configured channel count, to a temp file.
            Dim formatType As AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
            Select Case formatType.FormatType
                Case AudioFormat.FormatTypeEnum.AnyOriginalFormat
                    'for source audio format, we use wav and ask the system to delete the exported file (see below)
                    formatType = New AudioFormat(AudioFormat.FormatTypeEnum.Wav, AudioFormat.SamplerateEnum.SampleRate48000, formatType.Channels)
                    filename = GetTempFilename(MultimediaMethods.GetAudioFileExtension(formatType.FormatType))
                    requestTempExportFile = True
                Case Else
                    filename = _MyriadDatabase.Media.GetItemFilename(newMediaItemId, formatType.FormatType)
            End Select

            _AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False

            Try
                ' The casts map the format's numeric bitrate, channel and sample-rate values
                ' directly onto the encoder's enums, so both sides must use the same numbering.
                ' Every other format uses the plain Save overload.
                If formatType.FormatType = AudioFormat.FormatTypeEnum.MP3 Then
                    Dim encodingInfo As New LanviVia.AudioEditor2LameEncClass
                    With encodingInfo
                        .Bitrate = CType(formatType.BitRate, LanviVia.BitrateConstants)
                        .Channels = CType(formatType.Channels, LanviVia.ChannelsConstants)
                        .Frequency = CType(formatType.SampleRate, LanviVia.FrequencyConstants)
                    End With
                    _AxEditor.Editor.FileFormat.SetFormatMP3Ex(encodingInfo)
                    _AxEditor.Editor.Save(filename, True, LanviVia.FormatTypeConstants.eMP3)
                Else
                    _AxEditor.Editor.Save(filename, True)
                End If
            Catch ex As Exception
                ' A failed save reports the target filename, refreshes the wave highlight and
                ' clears IsWorking before returning False.
                ReportError($"{String.Format(PlayoutStringResources.ExportingSectionMediaItemTo0Text, filename)}", ex)
                WaveHighlightChanged()
                IsWorking = False
                Return False
            End Try

            ' The title is built from the source item before the import, so it always names the
            ' item the clip came from.
            Dim newMediaItemTitleTemplate As String = $"{String.Format(PlayoutStringResources.ClipOfValueText, _MediaItem.ItemTitle)}"

            ' If a status can still be read for the target id, the item there is deleted before
            ' import, whether or not the overwrite branch above already deleted it.
            Dim newMIStatus As MyriadDatabaseCore6.MyriadMedia.ReadItemStatusResult = Await _MyriadDatabase.Media.ReadItemStatusAsync(newMediaItemId, False)
            If newMIStatus IsNot Nothing Then
                Await _MyriadDatabase.Media.DeleteItemAsync(newMediaItemId, Nothing, False)
            End If

            'now import the new item into its new database position (name it to make it idetifiable)
            Dim importParams As New MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams
            ' The temp wav is deleted after import. A specific-format save is left in place
            ' because it is written to the item's own filename.
            If requestTempExportFile = True Then importParams.Flags = importParams.Flags Or MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams.ImportFlags.DeleteFileAfterImport
            Dim importResult As MyriadDatabaseCore6.MyriadMedia.ImportMediaFileResult = Await _MyriadDatabase.Media.ImportMediaFileAsync(newMediaItemId, filename, importParams, False)
            ' After a successful import, the item is read back and given the clip title, a new
            ' ArtistInfo built from each source artist, and a description naming the source media
            ' id. It is then written with only the library and media-item key duplicate checks. A
            ' failed import clears IsWorking, hides the progress bar and returns False.
            If importResult.Success = True Then
                Dim importedMediaItem As MediaItem = _MyriadDatabase.Media.ReadItem(newMediaItemId, False)
                If importedMediaItem IsNot Nothing Then
                    With importedMediaItem
                        .ItemTitle = newMediaItemTitleTemplate
                        For Each ar As ArtistInfo In _MediaItem.Artists
                            Dim tempArtist As New ArtistInfo(ar)
                            .AddArtist(tempArtist)
                        Next
                        .ItemDescription = $"{String.Format(PlayoutStringResources.FromMediaItem0Text, _MediaItem.MediaId.ToString)}"
                    End With
                    _MyriadDatabase.Media.WriteItem(importedMediaItem, MediaItemAdditionalInfoEnum.None, MyriadDatabaseCore6.MyriadMedia.WriteMediaItemFlags.OnlyCheckDuplicateLibraryAndMediaItemKeys)
                End If
            Else
                IsWorking = False
                HideProgressBar()
                Return False
            End If

            ' The new id is remembered as the most recent new item only when there is a current
            ' user.
            If _CurrentUser IsNot Nothing Then _CurrentUser.Preferences.MediaItems.MostRecentNewMediaItemId = newMediaItemId
            WaveHighlightChanged()
            IsWorking = False
            Return True
        Catch ex As Exception
            IsWorking = False
            HideProgressBar()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' mixInsert is passed unchanged to AudioInsertFile. An empty pad list only hides the progress
    ''' bar, so nothing is inserted.
    ''' </summary>
    Public Async Sub AudioInsertPadAsync(ByVal mixInsert As Boolean)
        DisplayProgressBar(PlayoutStringResources.InsertPadText)

        'empty pad if there is nothing to play
        If _PadMediaListPlayer.MediaList.Items.Count = 0 Then
            HideProgressBar()
        Else
            ' The mixdown reuses the edited item's audio format but forces linear PCM wav, so the
            ' inserted audio keeps the item's sample rate and channel settings.
            Dim tempFilename As String = GetTempFilename("wav")
            Dim tempAudioFormat As Multimedia6.AudioFormat = _MediaItem.AudioFormat.GetCopy
            tempAudioFormat.FormatType = Multimedia6.AudioFormat.FormatTypeEnum.Wav
            tempAudioFormat.WavFormatTag = Multimedia6.AudioFormat.WavFormatTagsEnum.LinearPCM
            _PadInsertInsertInProgress = True
            Dim mixdownParams As New MediaList.MixdownParams With {.Filename = tempFilename, .AudioFormat = tempAudioFormat, .HookMode = _PadMediaListPlayer.MediaList.HookMode, .Progress = Progress}
            ' Task.Run keeps the window responsive while the mixdown runs. The lambda reads
            ' _PadMediaListPlayer on the worker thread.
            Dim res As Boolean = Await Task.Run(Function()
                                                    With _PadMediaListPlayer.MediaList
                                                        Return .MixdownToFile(mixdownParams)
                                                    End With
                                                End Function)
            _PadInsertInsertInProgress = False

            If res = True Then
                ' A True result can still leave a missing or zero-length file. That case warns
                ' with the temp path and inserts nothing.
                If GetFileLength(tempFilename) <= 0 Then
                    HideProgressBar()
                    MessageBox.Show(String.Format(PlayoutStringResources.ExportedPadMixdownValueCannotBeFoundText, tempFilename), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Else

                    ' An untitled item is given a default title so that audio created from the pad
                    ' is identifiable.
                    If _MediaItem.ItemTitle = "" Then
                        _MediaItem.ItemTitle = PlayoutStringResources.CreatedFromThePadText
                    End If

                    ' The temp file is deleted after the insert. Any delete error is ignored, so a
                    ' leftover temp file cannot fail an insert that already succeeded.
                    AudioInsertFile(mixInsert, tempFilename)
                    'clean up tempfile
                    Try
                        IO.File.Delete(tempFilename)
                    Catch ex As Exception

                    End Try
                End If
            Else
                HideProgressBar()
            End If
        End If
    End Sub

#End Region

End Class
