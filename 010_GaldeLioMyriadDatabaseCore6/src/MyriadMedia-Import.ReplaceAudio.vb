Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods

' ************************************************************************************************
'
'   Public Class MyriadMedia (partial)
'
'   Functions associated with importing and exporting files
'
' ------------------------------------------------------------------------------------------------
'
'   Change History
'
'   7.13.5      27Aug20     Added a new function ReplaceMediaItemAudioAsync() to allow a media
'               item entry to be updated / replaced with newly imported audio
'
'   7.13.2      08Jul20     Fixed a small bug when deleting preview transcribe files when updating
'               the underlying media item with newly imported audio
'
' ***********************************************************************************************

Partial Public Class MyriadMedia
    Implements GaldeLio.MyriadDatabaseCore6.Media.IMedia, System.ComponentModel.INotifyPropertyChanged

    ' ************************************************************************************************
#Region "ReplaceMediaItemAudioAsync() / ReplaceMediaItemAudio()"

    Public Async Function ReplaceMediaItemAudioAsync(mediaItem As MediaItem, fileName As String, params As ImportMediaFileParams, preserveTiming As Boolean, preserveCopyright As Boolean, silentMode As Boolean) As Task(Of BooleanResult)

        ' ************************************************************************************************
        '
        '   Description:
        '     Replacing a media item's file entry does not change the code as the file
        '   is written to the correct location and points to the same media item id so
        '   all other media item metadata will remain unchanged.
        '
        '   This routine is for the situation where we are replacing a file with the same id
        '   but different metadata. For example, the orignal file may not have any copyright
        '   information while the replacement may. This routine allows us to above the
        '   option to write and import the new metadata into the media item's entry
        '
        ' ------------------------------------------------------------------------------------------------
        '
        '   Arguments
        '
        '     mediaItem            - a media item object that is used to generate the file's name
        '     fileName             - the full path filename of a file
        '     silentMode           - silent mode
        '
        ' ------------------------------------------------------------------------------------------------
        '
        '   Change History
        '
        '   7.13.5      27Aug20     Changed function name from ReplaceMediaFileAudio() to
        '               ReplaceMediaItemAudio()
        '
        ' ************************************************************************************************

        ___BRDebug.EnterMethod2(DebugMode.Debug, String.Format("{0}", fileName), "ReplaceMediaItemAudioAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3630)

        ' Nothing is imported or written when either the item or the filename is missing.
        If mediaItem Is Nothing OrElse String.IsNullOrWhiteSpace(fileName) Then
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoMediaItemAndOrFilenameSuppliedText)
        Else

            Dim importedMediaItem As New MediaItem
            ' This item holds the new file's own metadata; it also supplies the title and
            ' location used for the waveform below.
            importedMediaItem.ReadFromFile(fileName, True, silentMode)
            ' The file is imported under the existing MediaId, so the item keeps its id; on
            ' failure the stored item has not been written yet.
            Dim importMediaFileResult As ImportMediaFileResult = Await _MyriadDatabase.Media.ImportMediaFileIntoMediaLocationAsync(mediaItem.MediaId, importedMediaItem, fileName, params, False, Nothing, True, True, silentMode)
            If Not importMediaFileResult.Success Then
                ___BRDebug.ExitMethod2(DebugMode.Debug, "", "ReplaceMediaItemAudioAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3651)
                Return New BooleanResult(False, importMediaFileResult.FailureReason)
            End If

            ' We need to update the media item details from the imported file.
            ' Only the item columns below are updated to minimize the risk of
            ' messing with the current media file...

            With mediaItem

                ' An empty item now has audio behind it, so it becomes audio-only.
                If mediaItem.ContentType = MediaContentTypesEnum.EmptyItem Then mediaItem.ContentType = MediaContentTypesEnum.AudioOnly

                ' Copy the relevant fields over, dependent on the values of the
                ' preserveTiming and preserveCopyright parameters...

                If importMediaFileResult.MediaItem IsNot Nothing Then

                    ' *****
                    ' These fields ARE always overwritten as part of the new media file to be imported.
                    ' *****

                    .TotalLength = importMediaFileResult.MediaItem.TotalLength

                    ' Now, for times and copyright, we only ever change this if the preserve
                    ' value is false...

                    If Not preserveTiming Then
                        ' Each marker's start and end come from the imported file as a set;
                        ' with preserveTiming the old markers stay even though the length
                        ' changes.
                        .MediaLength.SetStartAndEnd(importMediaFileResult.MediaItem.MediaLength)
                        .Extro.SetStartAndEnd(importMediaFileResult.MediaItem.Extro)
                        .Hook.SetStartAndEnd(importMediaFileResult.MediaItem.Hook)
                        .Intro.SetStartAndEnd(importMediaFileResult.MediaItem.Intro)
                    End If

                    ' Runs whether or not the timings were copied, because TotalLength has
                    ' just been replaced and kept markers may no longer fit the new audio.
                    .CheckTimings()

                    If Not preserveCopyright AndAlso importMediaFileResult.MediaItem.Copyright.HasContent Then
                        .Copyright.SetXml(importMediaFileResult.MediaItem.Copyright.Xml)
                    End If

                End If

                ' Only a non-empty location replaces the current one.
                If importMediaFileResult.MediaItem IsNot Nothing AndAlso importMediaFileResult.MediaItem.MediaLocation > "" Then
                    .MediaLocation = importMediaFileResult.MediaItem.MediaLocation
                End If

            End With

            ' Writes item data and metadata and pushes the metadata into the file; on failure
            ' the preview files and waveform are left untouched.
            If Not _MyriadDatabase.Media.WriteItem(mediaItem, MediaItemAdditionalInfoEnum.ItemData Or MediaItemAdditionalInfoEnum.ItemMetaData, WriteMediaItemFlags.WriteMetadataToFile) Then
                Return New BooleanResult(False, My.Resources.DatabaseResources.FailedToSaveChangesToDatabaseText)
            End If

            ' We're now editing the file within the media location over the original - we
            ' need to explictly delete any preview files so that they are recreated. We do this
            ' by filename but we need the lot as they may already be MP3 and / or proxy'd instead
            ' or WAV files...

            Dim relativePath As String
            Dim searchPattern As String

            ' A missing preview folder or a path error just skips the cleanup.
            Try
                relativePath = _MyriadDatabase.FileLocations.GetMediaItemPreviewPath(mediaItem.MediaId)
                ' File title plus any extension, so MP3, proxy and WAV previews for this id
                ' all match and are recreated later.
                searchPattern = GetMediaItemFileTitle(mediaItem.MediaId) & "*.*"
                For Each sfile As String In Directory.GetFiles(relativePath, searchPattern, SearchOption.TopDirectoryOnly)
                    ' Each delete has its own handler so one locked or missing file does not
                    ' stop the rest.
                    Try
                        Call GeneralEx.DFSDelete(sfile)
                    Catch ex As Exception
                        ' ignore any errors
                    End Try
                Next sfile

            Catch ex As Exception
                ' Ignore any errors here
            End Try

            ' If we are set to create the peak file on import, then do so now,
            ' otherwise delete any existing peak file...

            If Not AzureStorage.IsConnected AndAlso _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled AndAlso _MyriadDatabase.DatabaseSettings.Media.PeakFilesCreateOnImport Then

                ' The progress item is optional; the caption uses the title read from the new
                ' file.
                If params.CreatePeakFileProgress IsNot Nothing Then params.CreatePeakFileProgress.Caption = String.Format(My.Resources.DatabaseResources.CreatingWaveform0Text, importedMediaItem.ItemTitle)
                ' Success means CreatePeakFile returned an object rather than Nothing.
                Dim peakFileCreated As Boolean = CreatePeakFile(importedMediaItem, params.CreatePeakFileProgress, True, silentMode) IsNot Nothing
                If params.CreatePeakFileProgress IsNot Nothing Then params.CreatePeakFileProgress.Success = If(peakFileCreated, ProgressItem.SuccessEnum.True, ProgressItem.SuccessEnum.False)

            Else

                ' Covers Azure being connected, waveforms disabled, or not creating them on
                ' import; the old waveform is removed so it cannot show the previous audio.
                Try
                    Call GeneralEx.DFSDelete(PeakFile.GetPeakFilename(importedMediaItem.MediaLocation))
                Catch ex As Exception
                    ' Ignore any errors here
                End Try

            End If

            ' Force a clearing of any T attributes that may have been set
            ' Changed on 3 Feb 2020 to only clear this if the flag is NOT set...

            If (params.Flags And ImportMediaFileParams.ImportFlags.SetFileAttrTemporary) = 0 Then

                ' Skipped when SetFileAttrTemporary was requested, so those files keep the
                ' attribute.
                Dim files As List(Of String)

                ___BRDebug.Append("Clearing Temp Attributes", DebugMode.Debug, DebugIndent.None)
                ___BRDebug.Append(String.Format("Clearing T Attribute from the file '{0}'", importedMediaItem.MediaLocation), DebugMode.Debug, DebugIndent.None)
                ' Clears every media location file for this id, not just the one named in the
                ' debug line.
                files = _MyriadDatabase.Media.GetMediaItemFiles(mediaItem.MediaId, LocationTypeEnum.LocationMedia, True)
                ' The counter runs from 1 to Count, so each file is read at index count - 1.
                For count As Integer = 1 To files.Count
                    Call GeneralEx.ClearTemporaryFileAttribute(files(count - 1))
                Next count

            End If

            ___BRDebug.ExitMethod2(DebugMode.Debug, "", "ReplaceMediaItemAudioAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3745)
            Return New BooleanResult(True)
        End If
    End Function

    ''' <summary>
    ''' Scans the item's audio file into the peak (waveform) file beside it; forceScan rebuilds one
    ''' that is already there (the audio was replaced). The caller sets the progress item's caption
    ''' and outcome. Returns the peak file, or Nothing when the scan failed.
    ''' </summary>
    Public Function CreatePeakFile(mediaItem As MediaItem, progress As ProgressItem, forceScan As Boolean, silentMode As Boolean) As PeakFile
        If String.IsNullOrWhiteSpace(mediaItem?.MediaLocation) Then Return Nothing
        Try
            Dim peakFilename As String = PeakFile.GetPeakFilename(mediaItem.MediaLocation)
            Dim peak As New PeakFile()
            Dim result = peak.ScanAudioFile(mediaItem.MediaLocation, peakFilename, forceScan)
            If result = PeakFile.PeakFileErrorEnum.Ok Then Return peak
            ___BRDebug.ReportError($"creating the waveform of '{mediaItem.MediaLocation}'", result.ToString, silentMode, False)
        Catch ex As Exception
            ___BRDebug.ReportError($"creating the waveform of '{mediaItem.MediaLocation}'", ex, silentMode, False)
        End Try
        Return Nothing
    End Function

#End Region

End Class
