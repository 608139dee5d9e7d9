' Imports a media item from a zip transport file into a given media Id, checking the database, the
' Id and any item already at that Id before it does anything else. It opens the archive, picks a
' primary audio file in MyriadPlayout mode, reserves the item, unpacks the archive into a new
' working folder, and hands one extracted file to ImportMediaFileAsync. A reservation made along
' the way is released by the failure branches that follow it, and the working folder is removed
' after the import call. IsPathInsideFolder keeps extracted entries and the chosen file path
' inside the working folder.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Compression
Imports System.Windows
Imports GaldeLio.Common6
Imports HelperWpf
Imports System.Data.Common
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6.AudioFormat
Imports CsvHelper.Configuration
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GeneralResources = GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources
Imports MediaResources = GaldeLio.MyriadDatabaseCore6.My.Resources.MediaResources

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Import a media item from a transport file
    ''' </summary>
    ''' <param name="mediaId">The Id of the media item to assign this import to</param>
    ''' <param name="transportFileName">The media item media file name</param>
    ''' <returns>An ImportMediaFileResult structure indicating a success or failure. If successful <see cref="ImportMediaFileResult"/>.MediaId will contain the new media item Id.</returns>
    Public Async Function ImportTransportFileAsync(mediaId As Integer,
                                              transportFileName As String,
                                              params As ImportTransportFileParams,
                                              Optional silentMode As Boolean = False) As Task(Of ImportMediaFileResult)

        ' Because this is a constant True, the trace enter and exit calls run on every path, and
        ' each Return below is preceded by a matching ExitMethod2 call.
        Const doDebug As Boolean = True

        If doDebug Then ___BRDebug.EnterMethod2(DebugMode.Trace, $"mediaId: {ToInvariantString(mediaId)},importFilename: {transportFileName}")
        If _MyriadDatabase Is Nothing Then
            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "No MyriadDatabase object")
            Return New ImportMediaFileResult(False, My.Resources.DatabaseResources.NoMyriaddatabaseObjectText)
        End If

        If _MyriadDatabase.DatabaseSettings Is Nothing Then
            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "No database settings object")
            Return New ImportMediaFileResult(False, My.Resources.DatabaseResources.NoMyriadDatabaseSettingsText)
        End If

        ' A missing params object is replaced by defaults, so the many flag and progress checks
        ' further down need no null guards.
        If params Is Nothing Then params = New ImportTransportFileParams

        ' The preview arguments are built before any checks because the same instance is later
        ' used to build the ActionEvent arguments on success.
        Dim previewEventArgs As New MyriadMediaPreviewActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.ImportTransportFile)
        previewEventArgs.MediaId = mediaId
        previewEventArgs.ParamString = transportFileName

        If Not IsMediaIdValid(mediaId) Then
            If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, MediaResources.InvalidMediaIdText)
            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "invalid mediaId")
            Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.InvalidMediaIDParenthesesText, mediaId))
        End If

        ' A Nothing result means the Id is treated as free; only in that case is the item reserved
        ' after the archive has been inspected.
        Dim readResult = Await ReadItemStatusAsync(mediaId, silentMode)
        If Not readResult Is Nothing Then
            With readResult
                ' Only a Normal item with a non-negative length counts as occupied. Any other
                ' status falls through, and the import later treats the item as already reserved.
                If (.ItemStatus = MediaItem.ItemStatusFlags.Normal) AndAlso (.TotalLength >= TimeSpan.Zero) Then
                    If params.ForceOverrideExistingItem Then
                        ' Deleting the existing item must not touch its last-modified date. The
                        ' silent flag is added so that deletion shows no prompts either.
                        Dim writeItemFlags = WriteMediaItemFlags.InhibitAutoUpdateLastModified
                        If silentMode Then writeItemFlags = writeItemFlags Or WriteMediaItemFlags.SilentMode

                        Dim result = Await DeleteItemAsync(mediaId, Nothing, New DeleteItemParams(writeItemFlags))
                        ' If DeleteItemAsync returns Nothing, the null-conditional test yields
                        ' Nothing, this branch is skipped and the import carries on.
                        If Not result?.Result Then
                            ' couldn't delete
                            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, My.Resources.DatabaseResources.MediaItemAlreadyInUseCouldNotBeDeletedText)
                            If Not silentMode Then TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseCouldNotBeDeletedText, transportFileName, ToInvariantString(mediaId)), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "media item is already in use and could not be deleted")
                            Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.MediaIdAlreadyInUse0CouldNotBeDeletedText, mediaId))
                        End If

                    Else
                        ' disallow importing over media item if it already exists
                        If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, My.Resources.DatabaseResources.MediaItemAlreadyInUseText)
                        If Not silentMode Then TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseText, transportFileName, ToInvariantString(mediaId)), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

                        If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "media item is already in use")
                        Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.MediaIdAlreadyInUseValueText, mediaId))
                    End If
                End If
            End With
        End If

        ' PreventCallbacks suppresses both this cancellable preview event and the ActionEvent
        ' raised after a successful import.
        If (params.Flags And ImportTransportFileParams.ImportFlags.PreventCallbacks) = 0 Then

            RaiseEvent PreviewActionEvent(Me, previewEventArgs)
            ' A cancel from a handler is returned with Success True and the cancelled text as its
            ' reason, so callers see it as a non-failure.
            If previewEventArgs.Cancel Then
                If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, GeneralResources.CancelledText)
                If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "Cancelled")
                Return New ImportMediaFileResult(True, GeneralResources.CancelledText)
            End If
        End If

        ' Progress items are prepared only when the caller supplied a progress sink and the unpack
        ' progress item has not been set up already.
        If params.Progress IsNot Nothing And params.CheckUnpackTransportFileProgress Is Nothing Then
            params.PrepareProgress(_MyriadDatabase, transportFileName)
        End If

        ' Any exception that escapes the inner handlers, for example ZipFile.Open on a missing or
        ' non-zip file, goes to the final Catch and is returned as a failure.
        Try

            ' The working folder is a new GUID folder under the item's media base path. The
            ' trailing backslash matters because the chosen file name is later appended to it by
            ' plain concatenation.
            Dim workingFolder As String = Path.Combine(GetMediaItemBasePath(mediaId, LocationTypeEnum.Media), Guid.NewGuid.ToString) & "\"


            Dim importFilename As String = ""
            Dim reservedItem As Boolean = False

            Using zipArchive = ZipFile.Open(transportFileName, ZipArchiveMode.Read)
                ' An entry qualifies when its extension maps to a known audio format, or when it
                ' is an xml or lst information file.
                Dim pFileEntries = From f In zipArchive.Entries Where Not MultimediaMethods.GetAudioFormatTypeFromFileExtension(f.FullName) = AudioFormat.FormatTypeEnum.Unknown Or Path.GetExtension(f.FullName).Equals(".xml", StringComparison.InvariantCultureIgnoreCase) Or Path.GetExtension(f.FullName).Equals(".lst", StringComparison.InvariantCultureIgnoreCase)


                Dim fileEntryEnumerable = From f In pFileEntries Select f
                ' An archive with no qualifying entries is rejected here. Nothing has been
                ' reserved or created yet, so no cleanup is needed.
                If fileEntryEnumerable.Count = 0 Then
                    If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, My.Resources.DatabaseResources.NoMediaOrInformationFilesInTransportFileText)
                    If params.CheckUnpackTransportFileProgress IsNot Nothing Then params.CheckUnpackTransportFileProgress.Success = ProgressItem.SuccessEnum.Failure
                    If Not silentMode Then TopMostMessageBox.Show(My.Resources.DatabaseResources.ThisNotValidTransportFileText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "not a valid transport file")
                    Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.ValueNotValidTransportFileText, transportFileName))
                End If

                ' A primary audio file is chosen only in MyriadPlayout mode. In any other mode
                ' importFilename stays empty, every entry is extracted and the first information
                ' file is imported.
                If MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeMyriadPlayout Then

                    '
                    ' look for a primary audio file. If there are more than one, ask the user which primary audio file to import
                    '
                    Dim fileEntries = (From f In fileEntryEnumerable Where MultimediaApi.GetMediaTypeFromFileExtension(f.FullName) = MultimediaApi.MediaTypeEnum.Audio And Not MultimediaMethods.GetAudioFormatTypeFromFileExtension(f.FullName) = AudioFormat.FormatTypeEnum.Unknown Select New Tuple(Of String, AudioFormat.FormatTypeEnum)(f.FullName, MultimediaMethods.GetAudioFormatTypeFromFileExtension(f.FullName))).ToArray

                    ' Zero audio entries leaves importFilename empty, which leads to a header-only
                    ' import from an information file. Exactly one entry is taken without asking.
                    Select Case fileEntries.Count
                    Case 0
                        ' no primary audio files
                    Case 1
                        ' single primary audio file
                        importFilename = fileEntries.First.Item1
                    Case Else
                        ' Each candidate is offered in archive order. No moves on to the next one,
                        ' Yes picks it, and Cancel stops asking. For three files answered No then
                        ' Yes, the second file is chosen.
                        If Not silentMode Then

                            For Each fileEntry In fileEntries
                                Dim answer = TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.DoYouWantToImport0QuestionText, fileEntry.Item1), ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                                If answer = MessageBoxResult.Cancel Then
                                    Exit For
                                Else
                                    If answer = MessageBoxResult.Yes Then
                                        importFilename = fileEntry.Item1
                                        Exit For
                                    End If
                                End If
                            Next

                            ' Both Cancel and answering No to every file leave the name empty, and
                            ' the import fails before anything is reserved.
                            If importFilename = "" Then
                                If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, My.Resources.DatabaseResources.UserDidntChooseFileToImportText)
                                If params.CheckUnpackTransportFileProgress IsNot Nothing Then params.CheckUnpackTransportFileProgress.Success = ProgressItem.SuccessEnum.Failure
                                If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "couldn't find a file to import in the transport file")
                                Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.CouldntFindFileToImportInTransportFile0Text, transportFileName))
                            End If

                        Else
                            ' no user prompts. Automatically import the first "Comfort broadcast"
                            Dim fileEntry = (From f In fileEntries Where f.Item2 = AudioFormat.FormatTypeEnum.ComfortAudio Select f.Item1).FirstOrDefault
                            importFilename = fileEntry
                            If String.IsNullOrWhiteSpace(importFilename) Then
                                ' just assign the first primary file
                                importFilename = fileEntries.First.Item1
                            End If
                        End If
                    End Select
                End If

                ' Only a free Id is reserved. It is flagged as import and move/copy in progress
                ' and tagged with this computer's name. The returned flag decides whether later
                ' failures release it.
                If readResult Is Nothing Then
                    reservedItem = Await ReserveItemAsync(mediaId, MediaItem.ItemStatusFlags.ImportInProgress Or MediaItem.ItemStatusFlags.MoveCopyInProgress, GeneralResources.ImportingText, String.Format(My.Resources.DatabaseResources.ImportingValueText, Path.GetFileName(transportFileName)), String.Format(GeneralResources.OnComputerNameValueText, My.Computer.Name), My.Computer.Name, silentMode:=silentMode)
                Else
                    ' An existing record was either deleted above or was in a non-Normal state. It
                    ' is treated as reserved so that failure paths release it.
                    reservedItem = True
                End If

                ' Unpacking is reported as 25% complete once selection and reservation are done.
                ' Extraction then fills the remaining 75%.
                If params.CheckUnpackTransportFileProgress IsNot Nothing Then params.CheckUnpackTransportFileProgress.Progress = 25


                ' A leftover folder with the same GUID name is wiped first. If it cannot be wiped,
                ' the reservation is released and the import fails.
                If Directory.Exists(workingFolder) Then
                    Dim emptyError As Exception = Nothing
                    Try
                        ' get rid of working folder if already exists
                        My.Computer.FileSystem.DeleteDirectory(workingFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
                    Catch ex As Exception
                        emptyError = ex
                    End Try
                    If emptyError IsNot Nothing Then
                        If reservedItem Then
                            Await ReleaseReservedItemAsync(mediaId, silentMode)
                            reservedItem = False
                        End If
                        If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, String.Format(My.Resources.DatabaseResources.CouldntEmptyWorkingFolder0Text, workingFolder))
                        ' ReportErrorTopMost returns the report text, which becomes the failure
                        ' reason. silentMode is passed so it can suppress the on-screen report.
                        Dim report As String = ___BRDebug.ReportErrorTopMost(String.Format(My.Resources.DatabaseResources.EmptyingWorkingFolder0ToUnpackTransportFile1IntoText, workingFolder, transportFileName), emptyError, silentMode)
                        Try
                            ' A non-recursive delete only succeeds on an empty folder. Its error
                            ' is ignored because the failure has already been reported.
                            Directory.Delete(workingFolder)
                        Catch ex2 As Exception
                        End Try
                        If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "failed to empty working folder")
                        Return New ImportMediaFileResult(False, report)
                    End If
                End If

                ' SharedMethods.CreateDirectory signals failure through its return value. In that
                ' case the reservation is released before returning.
                If Not SharedMethods.CreateDirectory(workingFolder, silentMode) Then
                    If reservedItem Then
                        Await ReleaseReservedItemAsync(mediaId, silentMode)
                        reservedItem = False
                    End If
                    If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, String.Format(My.Resources.DatabaseResources.CouldntCreateWorkingFolder0Text, workingFolder))
                    If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "failed to create working folder")
                    Return New ImportMediaFileResult(False, String.Format(My.Resources.DatabaseResources.CouldntCreateWorkingFolder0Text, workingFolder))
                End If

                Dim unpackError As Exception = Nothing
                Try
                    Dim filesInZipWithinFolder As ReadOnlyCollection(Of ZipArchiveEntry)
                    ' With no chosen file, every entry is extracted. Otherwise only entries whose
                    ' folder equals the chosen name without extension are kept, so "Song\Song.wav"
                    ' keeps "Song\Song.xml" but drops root-level entries.
                    Dim importFilenameWithoutExt As String = Path.GetFileNameWithoutExtension(importFilename)
                    If importFilenameWithoutExt = "" Then
                        filesInZipWithinFolder = zipArchive.Entries
                    Else
                        filesInZipWithinFolder = New ReadOnlyCollection(Of ZipArchiveEntry)(zipArchive.Entries.Where(Function(f) Path.GetDirectoryName(f.FullName) = importFilenameWithoutExt).ToList)
                    End If

                    '
                    ' extract all files from the zip archive, skipping any audio content file if the archive holds an xml file
                    '
                    Dim ignoreContent As Boolean = False
                    ' In MyriadPlayout mode, an xml file among the selected entries makes every
                    ' audio entry be skipped. An error during this check is swallowed and leaves
                    ' ignoreContent False.
                    Try
                        If MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.MyriadPlayout Then
                            If filesInZipWithinFolder.Any(Function(entry) Path.GetExtension(entry.FullName).ToLower = ".xml") Then
                                ' there is an xml file in the zip file, that means it's an AncillarFile zip
                                ignoreContent = True
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    For i = 0 To filesInZipWithinFolder.Count - 1
                        Dim file As ZipArchiveEntry = filesInZipWithinFolder(i)
                        Try
                            Dim targetFile As String = Path.Combine(workingFolder, file.FullName)
                            If ignoreContent AndAlso (MultimediaApi.GetMediaTypeFromFileExtension(file.FullName) = MultimediaApi.MediaTypeEnum.Audio) Then
                                Continue For
                            End If
                            ' Entries whose full path resolves outside the working folder, such as
                            ' names containing "..\", are skipped rather than extracted.
                            If Not IsPathInsideFolder(workingFolder, targetFile) Then
                                Continue For
                            End If
                            ' Nested entry paths need their subfolders created before
                            ' ExtractToFile can write into them.
                            Directory.CreateDirectory(Path.GetDirectoryName(targetFile))
                            ' ExtractToFile does not overwrite, so a duplicate entry name throws.
                            ' The per-file Catch then skips that entry.
                            file.ExtractToFile(targetFile)
                            GeneralEx.SetTemporaryFileAttribute(targetFile)
                            ' The index counts every selected entry, including skipped ones. With
                            ' 4 entries, finishing the second gives 25 + (2 / 4) * 75 = 62.5.
                            ' Entries skipped by Continue For do not update progress.
                            If params.CheckUnpackTransportFileProgress IsNot Nothing Then params.CheckUnpackTransportFileProgress.Progress = 25 + ((i + 1) / filesInZipWithinFolder.Count) * 75
                        Catch ex As Exception
                            ' problem with file in transport file, skip
                        End Try
                    Next

                    ' Unpacking is marked successful even when some entries were skipped, because
                    ' per-file errors are swallowed inside the loop.
                    If params.CheckUnpackTransportFileProgress IsNot Nothing Then params.CheckUnpackTransportFileProgress.Success = ProgressItem.SuccessEnum.Success
                Catch ex As Exception
                    unpackError = ex
                End Try
                ' Only errors raised outside the per-file handler, such as building the entry
                ' list, reach this failure path.
                If unpackError IsNot Nothing Then
                    If reservedItem Then
                        Await ReleaseReservedItemAsync(mediaId, silentMode)
                        reservedItem = False
                    End If
                    If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, String.Format(My.Resources.DatabaseResources.CouldntUnpackIntoWorkingFolder0Text, workingFolder))
                    Dim report As String = ___BRDebug.ReportErrorTopMost(String.Format(My.Resources.DatabaseResources.UnpackingTransportFile0IntoFolder1Text, transportFileName, workingFolder), unpackError, silentMode)
                    Try
                        ' The non-recursive delete fails silently if any files were already
                        ' extracted into the folder.
                        Directory.Delete(workingFolder)
                    Catch ex2 As Exception
                    End Try
                    If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "failed to unpack transport file")
                    Return New ImportMediaFileResult(False, report)
                End If
            End Using


            '
            ' Import the transport file files
            '
            Dim workingFile() As String = (From f In Directory.EnumerateFiles(workingFolder, "*.*", SearchOption.AllDirectories) Select f).ToArray
            Dim convertParams As New ImportMediaFileParams
            ' A non-empty chosen name is joined to the working folder and checked to still lie
            ' inside it. Otherwise the first extracted xml or lst file is used, or Nothing if
            ' there is none, as a header-only import.
            If importFilename > "" AndAlso IsPathInsideFolder(workingFolder, workingFolder & importFilename) Then
                importFilename = workingFolder & importFilename
            Else
                ' select first information file
                importFilename = (From f In workingFile Where Path.GetExtension(f).Equals(".xml", StringComparison.InvariantCultureIgnoreCase) Or Path.GetExtension(f).Equals(".lst", StringComparison.InvariantCultureIgnoreCase) Select f).FirstOrDefault
                convertParams.IsHeaderOnlyImport = True
            End If

            ' The import receives the caller's progress items, settings and normalisation
            ' overrides. The transport file's base name is used as a fallback title.
            With convertParams
                .IsImportingTransportFile = True
                .Progress = params.Progress
                .ScanFileProgress = params.ScanFileProgress
                .ImportFileProgress = params.ImportFileProgress
                .PostImportActionsProgress = params.PostImportActionsProgress
                .CreatePeakFileProgress = params.CreatePeakFileProgress
                .FallbackTitle = Path.GetFileNameWithoutExtension(transportFileName)
                .PreserveLastModifiedDate = params.PreserveLastModifiedDate
                ' The path passed to the import lies inside the working folder, so DeleteOriginal
                ' applies to that extracted copy. The transport file is handled by the separate
                ' DeleteOriginal test on params below.
                .Flags = .Flags Or ImportMediaFileParams.ImportFlags.DeleteOriginal
                .Flags = .Flags Or ImportMediaFileParams.ImportFlags.ReadInformation
                ' Only PreventCallbacks, SetFileAttrTemporary and AutoTop are copied across from
                ' the transport flags to the import flags.
                If (params.Flags And ImportTransportFileParams.ImportFlags.PreventCallbacks) <> 0 Then .Flags = .Flags Or ImportMediaFileParams.ImportFlags.PreventCallbacks
                If (params.Flags And ImportTransportFileParams.ImportFlags.SetFileAttrTemporary) <> 0 Then .Flags = .Flags Or ImportMediaFileParams.ImportFlags.SetFileAttrTemporary
                If (params.Flags And ImportTransportFileParams.ImportFlags.AutoTop) <> 0 Then .Flags = .Flags Or ImportMediaFileParams.ImportFlags.AutoTop
                .NormaliseModeOverride = params.NormaliseModeOverride
                .NormaliseOverridedB = params.NormaliseOverridedB
                .Settings = params.Settings
            End With

            Dim result = Await ImportMediaFileAsync(mediaId, importFilename, convertParams, silentMode)
            ' overallSuccess covers only the tidy-up steps. It sets the tidy-up progress result
            ' but never changes the result returned to the caller.
            Dim overallSuccess As Boolean = True

            If result.Success Then
                ' The transport file is deleted only after a successful import, and only when the
                ' caller asked for it. A failed delete is recorded only in the tidy-up status.
                If (params.Flags And ImportTransportFileParams.ImportFlags.DeleteOriginal) <> 0 Then
                    ' get rid of the transport file
                    Try
                        FileIO.FileSystem.DeleteFile(transportFileName)
                        If params.TidyingUpProgress IsNot Nothing Then
                            params.TidyingUpProgress.Progress = 50
                        End If
                    Catch ex As Exception
                        overallSuccess = False
                    End Try
                End If
            Else
                If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, String.Format(My.Resources.DatabaseResources.FailedToImportMediaItemToDatabase0Text, result.FailureReason))
            End If

            Try
                ' The working folder and all its contents are removed whether or not the import
                ' succeeded.
                FileIO.FileSystem.DeleteDirectory(workingFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                overallSuccess = False
            End Try

            If params.TidyingUpProgress IsNot Nothing Then
                params.TidyingUpProgress.Progress = 100
                params.TidyingUpProgress.Success = If(overallSuccess = True, ProgressItem.SuccessEnum.Success, ProgressItem.SuccessEnum.Failure)
            End If

            ' On success the history entry carries the caller's source notes, if any, and
            ' listeners get an ActionEvent built from the preview arguments.
            If result.Success Then
                ' success. Tell the database it may need updating
                Dim notes As String = ""
                If Not String.IsNullOrWhiteSpace(params.SourceFileNotes) Then notes = String.Format(My.Resources.DatabaseResources.OriginalLocationColonText, params.SourceFileNotes)
                If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedTransportFile, mediaId, transportFileName, notes, DirectoryEventStatusEnum.Success)
                If (params.Flags And ImportTransportFileParams.ImportFlags.PreventCallbacks) = 0 Then
                    RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(previewEventArgs))
                End If
            Else
                ' On failure the reservation is released. On success the item keeps its new state,
                ' so there is nothing to release.
                If reservedItem Then
                    Await ReleaseReservedItemAsync(mediaId, silentMode)
                    reservedItem = False
                End If
            End If
            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, $"Result: {result.ToString}")
            Return result

        Catch ex As Exception
            ' This catch reports the failure as opening the transport file, whichever step inside
            ' the Try threw.
            Dim report As String = ___BRDebug.ReportErrorTopMost(String.Format(My.Resources.DatabaseResources.OpeningTransportFile0Text, transportFileName), ex, silentMode)
            If doDebug Then ___BRDebug.ExitMethod2(DebugMode.Trace, "Failed opening transport file")
            Return New ImportMediaFileResult(False, report)
        End Try
    End Function

    ''' <summary>
    ''' Both paths are made absolute with GetFullPath, and the folder gets a trailing separator, so
    ''' "C:\w\abc" does not count as containing "C:\w\abcd\x". The comparison ignores case, and any
    ''' path error returns False.
    ''' </summary>
    Private Shared Function IsPathInsideFolder(folder As String, filePath As String) As Boolean
        Try
            Dim fullFolder As String = Path.GetFullPath(folder)
            If Not fullFolder.EndsWith(Path.DirectorySeparatorChar.ToString) Then fullFolder &= Path.DirectorySeparatorChar
            Return Path.GetFullPath(filePath).StartsWith(fullFolder, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
