' Imports an audio file into the media location for one media id and updates the supplied
' MediaItem to match. First it decides whether the file must be fully converted, only scanned for
' levels, or simply copied. That choice depends on the normalisation override, the
' permanent-processing setting, the playout mode, the AutoTop flag and how the file's format
' compares with the primary format. Converted files pass through CopyAudioFileNAudio, which can
' normalise, trim leading audio or gather a level summary. Other files are moved, copied or left
' in place and may then be scanned with ScanFileForLevels. Both paths shift markers, set levels
' and derive a custom gain through GetCustomGainForLevels. On failure they release the reservation
' and return a failed result; otherwise the extro is forced or auto-scanned before success is
' returned.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports CsvHelper.Configuration

Partial Public Class MyriadMedia

#Region "IMedia Import Functions"

  ''' <summary>
  ''' newMediaItem is changed in place: location, lengths, intro, loop, hook and extro markers, and
  ''' levels. The same object is returned inside a successful result. mediaRange may be Nothing; it
  ''' is then read by id only when the range default normalisation is wanted.
  ''' </summary>
  Public Async Function ImportMediaFileIntoMediaLocationAsync(mediaId As Integer, newMediaItem As MediaItem, importFileName As String, params As ImportMediaFileParams, isReserved As Boolean, mediaRange As MediaRange, mediaIsEntireFile As Boolean, resetExtroToLength As Boolean, silentMode As Boolean) As Task(Of ImportMediaFileResult)

    Dim fileprocessMode As FileProcessModeEnum
    Const DebugMode As DebugMode = Common6.DebugMode.Media
    EnterMethod2(DebugMode, "", "ImportMediaFileIntoMediaLocationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 2753)
    ' Progress items are prepared only when the caller supplied Progress and ImportFileProgress is
    ' not yet set, so prepared items are never replaced.
    If params.Progress IsNot Nothing Then
      If params.ImportFileProgress Is Nothing Then
        params.PrepareProgress(_MyriadDatabase, importFileName)
      End If
    End If
    Dim primaryAudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat
    Dim setMediaLengthToFullLength As Boolean = True
    ' The flag is False only in HybridSmoothStream playout mode. When it is True and the file
    ' isn't converted, the import file stays where it is and is used directly.
    Dim canProcessDuringImport As Boolean = MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode <> DatabasePlayoutModeEnum.HybridSmoothStream
    fileprocessMode = FileProcessModeEnum.None
    Dim normalisationParams As NormalisationParams = Nothing
    ' Any active normalisation forces a full conversion when PermanentlyProcessMediaDuringImport
    ' is set. Otherwise it only asks for a level scan, and the gain is then carried as
    ' CustomGaindB instead of being written into the audio.
    Select Case params.NormaliseModeOverride
      Case ImportItemBase.NormaliseModeOverrideEnum.Peak
        normalisationParams = New NormalisationParams(NormaliseModeEnum.Peak, params.NormaliseOverridedB)
        If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
          fileprocessMode = FileProcessModeEnum.ConvertFile
        Else
          If fileprocessMode = FileProcessModeEnum.None Then fileprocessMode = FileProcessModeEnum.ScanOnly
        End If
      Case ImportItemBase.NormaliseModeOverrideEnum.Rms
        normalisationParams = New NormalisationParams(NormaliseModeEnum.Rms, params.NormaliseOverridedB)
        If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
          fileprocessMode = FileProcessModeEnum.ConvertFile
        Else
          If fileprocessMode = FileProcessModeEnum.None Then fileprocessMode = FileProcessModeEnum.ScanOnly
        End If
      ' The target range's settings supply the normalisation. A missing range or Nothing settings
      ' leaves the mode at None, and normalisationParams may still hold a range setting whose mode
      ' is None.
      Case ImportItemBase.NormaliseModeOverrideEnum.UseRangeDefault
        If mediaRange Is Nothing Then
          mediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(mediaId)
        End If
        If mediaRange IsNot Nothing Then
          normalisationParams = mediaRange.Settings.Normalisation
          If normalisationParams IsNot Nothing Then
            If normalisationParams.Mode <> NormaliseModeEnum.None Then
              'if we use a normalisation algorithm, we must ensure that the target media range has it applied
              If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                fileprocessMode = FileProcessModeEnum.ConvertFile
              Else
                If fileprocessMode = FileProcessModeEnum.None Then fileprocessMode = FileProcessModeEnum.ScanOnly
              End If

            End If
          End If
        End If
      ' Disabled leaves normalisationParams Nothing and the mode at None.
      Case ImportItemBase.NormaliseModeOverrideEnum.Disabled
    End Select
    ' This is a second pass over the mode. With permanent processing, ScanOnly is raised to
    ' ConvertFile, and the AutoTop flag also forces conversion because discarding the start needs
    ' the audio rewritten. Without permanent processing, a HybridSmoothStream database always at
    ' least scans.
    If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
      If fileProcessMode = FileProcessModeEnum.ScanOnly Then fileProcessMode = FileProcessModeEnum.ConvertFile
      If (params.Flags And ImportMediaFileParams.ImportFlags.AutoTop) <> 0 Then
        fileprocessMode = FileProcessModeEnum.ConvertFile
      End If
    Else
      If Not canProcessDuringImport Then
        If fileProcessMode = FileProcessModeEnum.None Then fileProcessMode = FileProcessModeEnum.ScanOnly
      End If
    End If
    ' Even when nothing else asked for conversion, a file that cannot be processed during import
    ' must match the primary format. A format that can't be read counts as a mismatch.
    If fileprocessMode <> FileProcessModeEnum.ConvertFile AndAlso primaryAudioFormat IsNot Nothing Then
      If newMediaItem.AudioFormat Is Nothing Then
        ' The format is read from importFileName, the file being imported. If it cannot be read,
        ' the file is converted below.
        newMediaItem.AudioFormat = MultimediaMethods.ReadAudioFormatFromAudioFile(importFileName)
      End If
      If Not canProcessDuringImport Then
        If newMediaItem.AudioFormat Is Nothing Then
          fileprocessMode = FileProcessModeEnum.ConvertFile
        ElseIf Not newMediaItem.AudioFormat.Equals(primaryAudioFormat) Then
          ' A mismatch is tolerated only when both formats are MP3 and the source bitrate is no
          ' more than 10 above the primary. For example, a primary MP3 at 128 accepts sources at
          ' 96 or 138 but converts one at 160. Any non-MP3 mismatch always converts.
          If newMediaItem.AudioFormat.FormatType <> AudioFormat.FormatTypeEnum.Mp3 OrElse primaryAudioFormat.FormatType <> AudioFormat.FormatTypeEnum.Mp3 OrElse newMediaItem.AudioFormat.BitRate > primaryAudioFormat.BitRate + 10 Then
            fileprocessMode = FileProcessModeEnum.ConvertFile
          End If
        Else
          'Items the same
        End If
      End If
    End If
    ' The flag stays True only while the media length still spans the whole file: start at zero,
    ' end within IsTimeNear's 0.25 tolerance of the total, and neither a transport file nor a
    ' metadata-level import. It later gates AutoTop, so a deliberately set start is never moved.
    If params.Settings.ForceMediaLength IsNot Nothing Then
      newMediaItem.MediaLength.Start = params.Settings.ForceMediaLength.Start
      newMediaItem.MediaLength.End = params.Settings.ForceMediaLength.End
      newMediaItem.CheckTimings()
      setMediaLengthToFullLength = False
    Else
      If newMediaItem.MediaLength.Start > TimeSpan.Zero OrElse Not IsTimeNear(newMediaItem.MediaLength.End, newMediaItem.TotalLength, 0.25) Then
        setMediaLengthToFullLength = False
      Else
        If params.IsImportingTransportFile OrElse params.metadataLevel >= MyriadMedia.ToolsMetadataScanningLevelEnum.MetadataOnly Then
          setMediaLengthToFullLength = False
        End If
      End If
    End If

    Append($"fileProcessMode={fileProcessMode}", DebugMode, DebugIndent.None)
    Dim destFilename As String
    ' On the convert path, the audio is written in the primary format to the id's filename.
    ' Progress events are wired only for the progress items that exist.
    If fileProcessMode = FileProcessModeEnum.ConvertFile Then
      Dim sourceFilename As String
      destFilename = GetItemFilename(mediaId, primaryAudioFormat.FormatType)
      Using audioConverter As New CopyAudioFileNAudio(False)
        Dim copier As CopyAudioFileNAudio = audioConverter
        sourceFilename = importFileName
        ' The progress description names the information file when one is given, and the import
        ' file otherwise.
        If params.InformationFilename > "" Then
          Dim filename As String = Path.GetFileName(params.InformationFilename)
          copier.CopyDescription = String.Format(My.Resources.DatabaseResources.ImportingValueText, filename)
        Else
          Dim filename As String = Path.GetFileName(importFileName)
          copier.CopyDescription = String.Format(My.Resources.DatabaseResources.ImportingValueText, filename)
        End If
        If params.ScanFileProgress IsNot Nothing Then
          AddHandler copier.ScanAudioStartEvent, AddressOf params.ScanFileStartEventHandler
          AddHandler copier.ScanAudioProgressEvent, AddressOf params.ScanFileProgressEventHandler
          AddHandler copier.ScanAudioEndEvent, AddressOf params.ScanFileEndEventHandler
        End If
        If params.ImportFileProgress IsNot Nothing Then
          AddHandler copier.AddAudioStartEvent, AddressOf params.IdealAudioStartEventHandler
          AddHandler copier.AddAudioProgressEvent, AddressOf params.IdealAudioProgressEventHandler
          AddHandler copier.AddAudioEndEvent, AddressOf params.IdealAudioEndEventHandler
        End If
        ' Without permanent processing, AutoTop only requests a level summary. The first audible
        ' time found later becomes the media start instead of trimming the file.
        If setMediaLengthToFullLength AndAlso (params.Flags And ImportMediaFileParams.ImportFlags.AutoTop) <> 0 Then
          copier.AutoTopThreshold = CSng(MultimediaApi.ConvertDecibelsToPercentage(MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTopThresholddB))
          If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
            Append($"AutoTop=True", DebugMode, DebugIndent.None)
            copier.AutoTop = True
          Else
            copier.ScanForLevelSummary = True
          End If
        End If
        If normalisationParams IsNot Nothing AndAlso normalisationParams.Mode <> NormaliseModeEnum.None Then
          If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
            copier.Normalise = True
            copier.NormalisationdB = normalisationParams.LeveldB
            Select Case normalisationParams.Mode
              Case NormaliseModeEnum.Peak
                copier.NormalisationMode = CopyAudioFileBase.NormaliseModeEnum.Peak
              Case NormaliseModeEnum.Rms
                copier.NormalisationMode = CopyAudioFileBase.NormaliseModeEnum.Rms
            End Select
          Else
            copier.ScanForLevelSummary = True
          End If
        End If
        Dim fileCopyParams As New CopyAudioFileParams With {
          .DestinationFormat = primaryAudioFormat,
          .DestFileAttributes = FileAttributes.Normal Or FileAttributes.Temporary 'we set to temporary while under construction
        }
        Append($"Copying audio into {destFileName} with T attribute", Common6.DebugMode.FileCopy, DebugIndent.None)
        Dim copyError As Exception = Nothing
        Try
          ' A result other than None means the copier has already reported the problem. The
          ' reservation is released, history is written, a message is shown unless silent, and a
          ' failed result carries the copier's error text.
          If copier.CopyAudioFile(sourceFilename, destFilename, fileCopyParams, silentMode) <> CopyResultEnum.None Then
            'already reported already
            If isReserved Then
              Await ReleaseReservedItemAsync(mediaId, silentMode)
              isReserved = False
            End If
            If params.WriteHistory Then
              LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, params.InformationFilename, copier.GetLastErrorDescription(), Directory6.DirectoryEventStatusEnum.None)
            End If
            If Not silentMode Then
              If params.ImportFileProgress IsNot Nothing Then params.ImportFileProgress.Success = ProgressItem.SuccessEnum.Failed
              HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.File0CannotBeImportedBecause1Text, importFileName, copier.GetLastErrorDescription), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            ExitMethod2(debugMode, "failed during copyAudioFile call", "ImportMediaFileIntoMediaLocationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3110)
            Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.ValueCouldNotBeImportedBecause1Text, importFileName, copier.GetLastErrorDescription))
          End If
        Catch ex As Exception
          copyError = ex
        End Try
        If copyError IsNot Nothing Then
          If isReserved Then
            Await ReleaseReservedItemAsync(mediaId, silentMode)
            isReserved = False
          End If
          If params.WriteHistory Then
            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, params.InformationFilename, copier.GetLastErrorDescription(), Directory6.DirectoryEventStatusEnum.None)
          End If
          If Not silentMode AndAlso params.ImportFileProgress IsNot Nothing Then params.ImportFileProgress.Success = ProgressItem.SuccessEnum.Failed
          ' Exceptions go through ReportError, whose returned text becomes the failed result's
          ' message.
          Dim errorMessage As String = ReportError(String.Format(My.Resources.DatabaseResources.ImportingValueText, importFileName), copyError, silentMode, False)
          ExitMethod2(debugMode, "exception during copyAudioFile call", "ImportMediaFileIntoMediaLocationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3125)
          Return New ImportMediaFileResult(False, errorMessage)
        End If
        With newMediaItem
          .MediaLocation = destFilename
          ' If the converted file's length can't be read, TotalLength becomes -1 second.
          .TotalLength = If(MultimediaMethods.ReadAudioFileLength(destFilename)?.Result, TimeSpan.FromSeconds(-1))
          ' When the item covers the whole file, its end follows the converted length. With
          ' resetExtroToLength, the extro collapses to a zero-length point at that end.
          If mediaIsEntireFile Then
            .MediaLength.End = .TotalLength
            If resetExtroToLength Then .Extro.SetStartAndEnd(.TotalLength, .TotalLength)
          End If
          ' When AutoTop discarded audio, every marker above zero moves back by the discarded time
          ' and is clamped at zero. For example, with 1.5 s discarded, an intro end at 4.0 s
          ' becomes 2.5 s and one at 1.0 s becomes 0. Markers at zero stay at zero.
          If copier.AutoTop AndAlso copier.AutoTopTimeDiscarded > TimeSpan.Zero Then
            Dim discardDuration As TimeSpan = copier.AutoTopTimeDiscarded
            .MediaLength.Start = TimeSpan.Zero
            If .Intro.Start > TimeSpan.Zero Then .Intro.Start = Max(.Intro.Start - discardDuration, TimeSpan.Zero)
            If .Intro.Middle > TimeSpan.Zero Then .Intro.Middle = Max(.Intro.Middle - discardDuration, TimeSpan.Zero)
            If .Intro.End > TimeSpan.Zero Then .Intro.End = Max(.Intro.End - discardDuration, TimeSpan.Zero)
            ' A loop whose start is zero is skipped entirely, even if its middle or end is set.
            For Each [loop] In .Loops
              If [loop].Start > TimeSpan.Zero Then
                If [loop].Start > TimeSpan.Zero Then [loop].Start = Max([loop].Start - discardDuration, TimeSpan.Zero)
                If [loop].Middle > TimeSpan.Zero Then [loop].Middle = Max([loop].Middle - discardDuration, TimeSpan.Zero)
                If [loop].End > TimeSpan.Zero Then [loop].End = Max([loop].End - discardDuration, TimeSpan.Zero)
              End If
            Next
            If .Hook.Start > TimeSpan.Zero Then .Hook.Start = Max(.Hook.Start - discardDuration, TimeSpan.Zero)
            If .Hook.Middle > TimeSpan.Zero Then .Hook.Middle = Max(.Hook.Middle - discardDuration, TimeSpan.Zero)
            If .Hook.End > TimeSpan.Zero Then .Hook.End = Max(.Hook.End - discardDuration, TimeSpan.Zero)
            ' A set extro is either collapsed onto the media end or moved back by the discarded
            ' time with its end pinned to the media end.
            If .Extro.Start > TimeSpan.Zero Then
              If resetExtroToLength Then
                .Extro.SetStartAndEnd(.MediaLength.End, .MediaLength.End)
              Else
                .Extro.Start = Max(.Extro.Start - discardDuration, TimeSpan.Zero)
                .Extro.End = .MediaLength.End
                resetExtroToLength = False
              End If
            End If
          Else
            If mediaIsEntireFile Then
              .MediaLength.End = .TotalLength
              If resetExtroToLength Then .Extro.SetStartAndEnd(.TotalLength, .TotalLength)
            End If
          End If
          ' On scan-only auto-top, the first audible time becomes the media start, but only if no
          ' start had been set.
          If Not copier.AutoTop AndAlso copier.ScanForLevelSummary Then
            If .MediaLength.Start.Equals(TimeSpan.Zero) Then
              If copier.FirstAudioTime IsNot Nothing Then
                newMediaItem.MediaLength.Start = copier.FirstAudioTime.Value
                newMediaItem.CheckTimings()
              End If
            End If
          End If
          ' Levels are stored only when the copier did not normalise and a left maximum was
          ' measured. Values are rounded to one decimal place before the gain is derived from
          ' them.
          If copier?.LevelsSummary IsNot Nothing AndAlso Not copier.Normalise Then
            If copier.LevelsSummary.LeftMaxdB IsNot Nothing Then
              Dim newLevels As New MediaItemLevels() With {.LevelsSummary = copier.LevelsSummary.RoundValuesToDecimalPlaces(1)}
              If normalisationParams IsNot Nothing Then
                Dim gain As Double? = MyriadMedia.GetCustomGainForLevels(normalisationParams, newLevels.LevelsSummary)
                ' A computed gain of exactly 0 or 1 leaves CustomGaindB unset.
                If gain IsNot Nothing AndAlso gain <> 0 AndAlso gain <> 1 Then
                  newLevels.CustomGaindB = gain
                End If
              Else
                ' Without normalisation, any custom gain the item already had is carried over into
                ' the new levels object, which replaces the old one.
                If newMediaItem?.Levels?.CustomGaindB IsNot Nothing Then
                  newLevels.CustomGaindB = newMediaItem?.Levels?.CustomGaindB
                End If
              End If
              ' With permanent processing, no custom gain is stored, including one carried over
              ' from the item.
              If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                newLevels.CustomGaindB = Nothing
              End If
              newMediaItem.Levels = newLevels
            End If
          End If
          .CheckTimings()
        End With
        ' Scan progress is marked complete here because the conversion included the scan. Handlers
        ' are detached before Using disposes the copier.
        If params.ScanFileProgress IsNot Nothing Then
          params.ScanFileProgress.Success = ProgressItem.SuccessEnum.Complete
          params.ScanFileProgress.Progress = 100
          RemoveHandler copier.ScanAudioStartEvent, AddressOf params.ScanFileStartEventHandler
          RemoveHandler copier.ScanAudioProgressEvent, AddressOf params.ScanFileProgressEventHandler
          RemoveHandler copier.ScanAudioEndEvent, AddressOf params.ScanFileEndEventHandler
        End If
        If params.ImportFileProgress IsNot Nothing Then
          RemoveHandler copier.AddAudioStartEvent, AddressOf params.IdealAudioStartEventHandler
          RemoveHandler copier.AddAudioProgressEvent, AddressOf params.IdealAudioProgressEventHandler
          RemoveHandler copier.AddAudioEndEvent, AddressOf params.IdealAudioEndEventHandler
        End If
      End Using
    Else
      ' On the non-convert path, a Nothing name becomes empty so the extension lookup below still
      ' works. A blank name skips the copy and the scan.
      If importFileName Is Nothing Then importFileName = ""
      ' The destination extension follows the source's own format because the audio isn't
      ' converted.
      destFilename = GetItemFilename(mediaId, MultimediaMethods.GetAudioFormatTypeFromFileExtension(importFileName))
      Dim createdFilename As String = destFilename
      Dim copyError As Exception = Nothing
      Try
        If Not String.IsNullOrWhiteSpace(importFileName) Then
          ' Any existing destination file is removed first, since the plain File.Copy and
          ' File.Move calls used here do not overwrite.
          If File.Exists(destFilename) Then DFSDelete(destFilename)
          ' createdFilename tracks the file that actually holds the audio, so the level scan reads
          ' the right one.
          If canProcessDuringImport Then
            'File was left in place
            createdFilename = importFileName
          ElseIf (params.Flags And ImportMediaFileParams.ImportFlags.DeleteOriginal) <> 0 Then
            ' Silent mode uses plain File calls. Otherwise the Visual Basic FileSystem calls show
            ' error dialogs, and a user cancel throws, which lands in the Catch below.
            If silentMode Then
              File.Move(importFileName, destFilename)
            Else
              FileIO.FileSystem.MoveFile(importFileName, destFilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.ThrowException)
            End If
          ElseIf silentMode Then
            File.Copy(importFileName, destFilename)
          Else
            FileIO.FileSystem.CopyFile(importFileName, destFilename, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.ThrowException)
          End If

          If params.ImportFileProgress IsNot Nothing Then
            params.ImportFileProgress.Progress = 100
            params.ImportFileProgress.Success = ProgressItem.SuccessEnum.Complete
          End If
          If fileProcessMode = FileProcessModeEnum.ScanOnly Then
            ' The scan is skipped only when metadata-level scanning was requested and the item
            ' already has levels.
            If params.metadataLevel < MyriadMedia.ToolsMetadataScanningLevelEnum.MetadataOnly OrElse newMediaItem.Levels Is Nothing Then
              Dim scan As New ScanFileForLevels()
              ' Cancellation follows the progress token source when there is one. Otherwise a
              ' default token is used, which can never be cancelled.
              Dim cancelToken As CancellationToken = If(params?.Progress?.CancellationTokenSource?.Token, New CancellationToken())
              If params?.ScanFileProgress IsNot Nothing Then
                params.ScanFileProgress.Progress = 0
                params.ScanFileProgress.Success = ProgressItem.SuccessEnum.Incomplete
              End If
              Dim result As BooleanResult = scan.ScanFile(createdFilename, MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTopThresholddB, params.ScanFileProgress, cancelToken)
              ' A Nothing result is treated as False here, so a failed scan leaves the levels and
              ' start untouched.
              If result?.Result Then
                If params?.ScanFileProgress IsNot Nothing Then params.ScanFileProgress.Success = ProgressItem.SuccessEnum.Complete
                If scan.Levels IsNot Nothing Then
                  Dim newLevels As New MediaItemLevels() With {.LevelsSummary = scan.Levels.RoundValuesToDecimalPlaces(1)}
                  ' The old custom gain is carried over only without normalisation; with
                  ' normalisation the gain is recomputed below.
                  If normalisationParams Is Nothing Then
                    If newMediaItem?.Levels?.CustomGaindB IsNot Nothing Then
                      newLevels.CustomGaindB = newMediaItem?.Levels?.CustomGaindB
                    End If
                  End If
                  newMediaItem.Levels = newLevels
                End If
                ' A forced media length, or a start that is already set, always wins over the
                ' scanned first-audio start.
                If params.Settings.ForceMediaLength Is Nothing AndAlso newMediaItem.MediaLength.Start.Equals(TimeSpan.Zero) Then
                  If scan.FirstAudioTime IsNot Nothing Then
                    newMediaItem.MediaLength.Start = scan.FirstAudioTime.Value
                    newMediaItem.CheckTimings()
                  End If
                End If
              End If
            Else
              'scanner thinks metadata scan will acquire info
            End If
          End If
          ' The gain is derived from freshly scanned levels or, when the scan was skipped, from
          ' the levels the item already had.
          If newMediaItem.Levels IsNot Nothing AndAlso normalisationParams IsNot Nothing Then
            Dim gain As Double? = MyriadMedia.GetCustomGainForLevels(normalisationParams, newMediaItem.Levels.LevelsSummary)
            If gain IsNot Nothing AndAlso gain <> 0 AndAlso gain <> 1 Then
              newMediaItem.Levels.CustomGaindB = gain
            End If
          End If
        End If
      Catch ex As Exception
        copyError = ex
      End Try
      ' Any failure here, including a cancelled copy dialog, releases the reservation, marks
      ' import progress failed and writes FileNotFoundText to history whatever the cause.
      If copyError IsNot Nothing Then
        If isReserved Then
          Await ReleaseReservedItemAsync(mediaId, silentMode)
          isReserved = False
        End If
        If params.ImportFileProgress IsNot Nothing Then params.ImportFileProgress.Success = ProgressItem.SuccessEnum.Failed
        If params.WriteHistory Then
          LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, params.InformationFilename, GeneralResources.FileNotFoundText, Directory6.DirectoryEventStatusEnum.None)
        End If
        Dim reportError As String = ReportErrorTopMost(String.Format(My.Resources.DatabaseResources.CopyingFile0To1Text, importFileName, destFilename), copyError, silentMode, False)
        ExitMethod2(debugMode, "failed during copy/move file into place", "ImportMediaFileIntoMediaLocationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3421)
        Return New ImportMediaFileResult(False, reportError)
      End If
      ' When the file was left in place, MediaLocation is not changed here.
      If Not canProcessDuringImport Then
        newMediaItem.MediaLocation = destFilename
      End If

    End If
    ' The read-only flag is cleared on the destination. Failures to read or set attributes,
    ' including a missing file, are ignored and do not fail the import.
    If Not canProcessDuringImport Then
      Try
        Dim attributes As FileAttributes = File.GetAttributes(destFilename)
        If (attributes And FileAttributes.ReadOnly) <> 0 Then
          Append($"Removing the readonly flag on '{destFilename}'", DebugMode, DebugIndent.None)
          Try
            File.SetAttributes(destFilename, attributes And (Not FileAttributes.ReadOnly))
          Catch ex As Exception

          End Try
        End If
      Catch Ex As Exception

      End Try
    End If
    ' Extro precedence is an offset from the media end, then a fixed extro time, then an auto
    ' scan. For example, an offset of -5 s with the media ending at 180 s gives 175 s, which is
    ' passed to ToRange with the media start and end.
    If params.Settings?.ForceExtroOffsetFromMediaEnd IsNot Nothing Then
      With newMediaItem
        .Extro.SetStartAndEnd(ToRange(.MediaLength.End + params.Settings.ForceExtroOffsetFromMediaEnd.Value, .MediaLength.Start, .MediaLength.End), .MediaLength.End)
        resetExtroToLength = False
      End With
    ElseIf params.Settings?.ForceExtro IsNot Nothing Then
      newMediaItem.Extro.SetStartAndEnd(ToRange(params.Settings.ForceExtro.Value, newMediaItem.MediaLength.Start, newMediaItem.MediaLength.End), newMediaItem.MediaLength.End)
      resetExtroToLength = False
    Else
      ' Header-only imports skip all extro handling and leave the progress items as they are.
      If Not params.IsHeaderOnlyImport Then
        If params.Flags.HasFlag(ImportMediaFileParams.ImportFlags.ForceAutoExtro) OrElse _MyriadDatabase.DatabaseSettings.Media.AlwaysAutoExtroOnImport Then
          ' The auto scan runs only when the current extro is shorter than 10 ms, so an existing
          ' extro is kept.
          If newMediaItem.Extro.Length < TimeSpan.FromSeconds(0.01) Then
            Append($"Scanning for extro", DebugMode, DebugIndent.None)
            Using copier As New CopyAudioFileNAudio
              If params.PostImportActionsProgress IsNot Nothing Then
                AddHandler copier.ScanAudioStartEvent, AddressOf params.extroScanFileStartEventHandler
                AddHandler copier.ScanAudioProgressEvent, AddressOf params.extroScanFileProgressEventHandler
                AddHandler copier.ScanAudioEndEvent, AddressOf params.extroScanFileEndEventHandler
              End If
              copier.CopyDescription = String.Format(My.Resources.DatabaseResources.Scanning0ForExtroText, newMediaItem.ItemTitle)
              ' The scan reads the original file when it stayed in place unconverted, and the file
              ' at MediaLocation otherwise.
              Dim scanFilename As String = If(canProcessDuringImport AndAlso fileProcessMode <> FileProcessModeEnum.ConvertFile, importFileName, newMediaItem.MediaLocation)
              Dim foundExtroTime As TimeSpan
              Dim result = copier.AutoFindExtroBydB(scanFilename, newMediaItem.MediaLength.End, _MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB, newMediaItem.Levels?.CustomGaindB, foundExtroTime)
              ' Only a completed scan that found a time above zero sets the extro start. Cancelled
              ' and other results leave the extro unchanged.
              Select Case result
                Case CopyResultEnum.Cancelled
                Case CopyResultEnum.None
                  If foundExtroTime > TimeSpan.Zero Then newMediaItem.Extro.Start = foundExtroTime
                Case Else
              End Select
              If params.PostImportActionsProgress IsNot Nothing Then
                RemoveHandler copier.ScanAudioStartEvent, AddressOf params.extroScanFileStartEventHandler
                RemoveHandler copier.ScanAudioProgressEvent, AddressOf params.extroScanFileProgressEventHandler
                RemoveHandler copier.ScanAudioEndEvent, AddressOf params.extroScanFileEndEventHandler
                params.PostImportActionsProgress.Progress = 100
                params.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Complete
              End If
              copier.Dispose()
            End Using
          Else
            ' The progress items are completed even when no extro scan is needed, so they don't
            ' stay incomplete.
            If params.ScanFileProgress IsNot Nothing Then
              params.ScanFileProgress.Success = ProgressItem.SuccessEnum.Complete
              params.ScanFileProgress.Progress = 100
            End If
            If params.PostImportActionsProgress IsNot Nothing Then
              params.PostImportActionsProgress.Progress = 100
              params.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Complete
            End If
          End If
        Else
          '160524 New logic to break out - Fwd Scan for levels happens with Scandestfile
          If params.ScanFileProgress IsNot Nothing Then
            params.ScanFileProgress.Success = ProgressItem.SuccessEnum.Complete
            params.ScanFileProgress.Progress = 100
          End If
          If params.PostImportActionsProgress IsNot Nothing Then
            params.PostImportActionsProgress.Progress = 100
            params.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Complete
          End If
        End If
      End If
    End If
    ExitMethod2(debugMode, "Success", "ImportMediaFileIntoMediaLocationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-Import.vb", 3563)
    Return New ImportMediaFileResult(True, "", newMediaItem)
  End Function

#End Region

  ''' <summary>
  ''' The gain in dB that brings measured levels to the normalisation level: the target less the
  ''' peak (Peak mode) or the classic RMS (RMS mode), e.g. target -4 with a -7.5 dB peak gives
  ''' 3.5. Nothing when normalisation is off or the level wasn't measured.
  ''' </summary>
  Public Shared Function GetCustomGainForLevels(normalisation As NormalisationParams, levels As LevelsSummary) As Double?
    If normalisation Is Nothing OrElse levels Is Nothing Then Return Nothing
    Dim measured As Single
    ' Any mode other than Peak or RMS, including None, yields Nothing.
    Select Case normalisation.Mode
      Case NormaliseModeEnum.Peak
        measured = levels.GetMaxLeveldB
      Case NormaliseModeEnum.RMS
        measured = levels.GetMaxRMSClassicLeveldB
      Case Else
        Return Nothing
    End Select
    If measured = Single.MinValue Then Return Nothing
    ' The gain is rounded to one decimal place. For example, a target of -4 against a measured
    ' peak of -7.46 gives 3.46, which rounds to 3.5.
    Return Math.Round(normalisation.LeveldB - measured, 1)
  End Function

End Class
