' Runs a batch media import for the wizard, placing each queued source file into the media
' database with shared options and reporting progress, cancellation and per-item results.
' RunImportInternalAsync sends each item either through the module-package import (.zip files) or
' the media-file import, or it rewrites an existing database item. It then applies extra metadata,
' list-file custom fields or the external-playout location, and may move the source file aside.
' InitialiseAsync loads categories and custom field types before allowed extensions are set, and
' SetDynamicListFileProperties depends on those custom field types. Item results go into each
' item's Result comments rather than being thrown.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.BRApi.Imports.CSV
Imports GaldeLio.Common6.BRApi.Imports.CSV.Dynamic
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard.MediaList
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard
    Partial Public Class MediaImporter
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Imports the items in list order and returns how many were imported. Failures are
        ''' recorded on the item, and the loop moves on to the next one. The import options are
        ''' built once before the loop and reused for every item. silentMode is passed only to the
        ''' write in update-existing mode.
        ''' </summary>
        Private Async Function RunImportInternalAsync(items As List(Of MediaImportItem), silentMode As Boolean) As Task(Of Int32)
            Dim importCount As Int32
            Dim writeUpdate As Boolean
            Dim isExternalPlayout As Boolean
            Dim importParams As MyriadMedia.ImportMediaFileParams
            Dim importTransportFileParams As MyriadMedia.ImportTransportFileParams
            Dim importResult As MyriadMedia.ImportMediaFileResult
            Dim lastOverallPercProgress, overallPercToAdd As Double
            Dim lastOverallPercProgress_Int32 As Integer
            Dim overallPercProgress_Int32 As Integer
            Dim i As Integer
            Dim importItem As MediaImportItem
            Dim displayName As String
            Dim isModulePackage As Boolean

            If True Then
                ' begin update code block ..
                _Report = Nothing
                ' These parameter objects are created once per run and shared by every item.
                ' Per-item fields such as Settings and InformationFilename are reassigned inside
                ' the loop. Progress objects are created only once and then kept.
                importParams = New MyriadMedia.ImportMediaFileParams()
                importTransportFileParams = New MyriadMedia.ImportTransportFileParams()
                importResult = New MyriadMedia.ImportMediaFileResult()
                ' In external playout, the audio is not copied, so normalisation, auto top/extro
                ' and the delete or move of the source file are all skipped.
                isExternalPlayout = (_MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.External)

                ' Each item adds this share of 100 percent. For example, with 4 items each adds
                ' 25. With an empty list this Double division gives Infinity without an error, and
                ' the loop does not run.
                overallPercToAdd = 100.0 / items.Count

                ' The file is moved to the Imported folder only for local playout with the
                ' MoveToImported action. The Delete action is handled by the import flags instead.
                writeUpdate = (isExternalPlayout = False AndAlso Me.PostImportAction = PostImportActionEnum.MoveToImported)

                ' set common parameters ..
                importTransportFileParams.Flags = MyriadMedia.ImportTransportFileParams.ImportFlags.SetFileAttrTemporary
                ' The transport import deletes the original only under the same conditions as the
                ' media import below.
                If isExternalPlayout = False AndAlso Me.PostImportAction = PostImportActionEnum.Delete Then importTransportFileParams.Flags = importTransportFileParams.Flags Or MyriadMedia.ImportTransportFileParams.ImportFlags.DeleteOriginal

                If isExternalPlayout = False Then
                    If Me.UseNormalisation Then
                        ' The wizard's normalisation mode is cast straight to the engine's enum,
                        ' so the two enums must keep matching values.
                        importParams.NormaliseModeOverride = CType(Me.NormalisationMode, MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum)
                        importParams.NormaliseOverridedB = CSng(Me.NormalisationdB)
                    Else
                        importParams.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Disabled
                    End If
                    ' Auto top and forced auto extro are added to the flags only when the audio is
                    ' copied, which is local playout.
                    If Me.AutoTop Then importParams.Flags = importParams.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.AutoTop
                    If Me.AutoExtro Then importParams.Flags = importParams.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.ForceAutoExtro
                End If

                ' Flags are combined with Or, so any bits already set on the new parameters are
                ' kept.
                importParams.Flags = importParams.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.SetFileAttrTemporary
                If isExternalPlayout = False AndAlso Me.PostImportAction = PostImportActionEnum.Delete Then importParams.Flags = importParams.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.DeleteOriginal
                importParams.IsRemoteMode = Me.IsRemoteMode
                ' Existing items are overwritten only in OverwriteAll mode. Other modes leave this
                ' False.
                importParams.ForceOverrideExistingItem = (Me.OverwriteMode = OverwriteModeEnum.OverwriteAll)

                ' set process params ..
                ItemProgress.MultiLine = (Me.IsRemoteMode = False)

                ' start ..
                TotalImportProgress.CurrentActionProgress = 0.0

                ' create delegate to add line to outputItems.Results ..
                Dim addBeforeAsyncDelegate = Sub(item As Object, index As Object) Me.OutputItems.ResultsAddBefore(item, index)
                ' The same playout-mode test as isExternalPlayout picks between adding each item
                ' before or after the given index in the results.
                Dim addAfterAsyncDelegate = Sub(item As Object, index As Object) Me.OutputItems.ResultsAddAfter(item, index)
                Dim addResultDelegate = If(Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal, addBeforeAsyncDelegate, addAfterAsyncDelegate)

                ' prepare and work through items ..
                lastOverallPercProgress = 0.0
                lastOverallPercProgress_Int32 = 0

                ' The loop counter is 1-based and is passed as the index to the results delegate,
                ' while items are read at i - 1.
                Dim i_end = items.Count
                For i = 1 To i_end

                    importItem = items(i - 1)
                    ' DidImport is cleared first, so an item that fails or is skipped reads False
                    ' even if it was imported before.
                    importItem.DidImport = False

                    ' An item without a media ID is marked failed and skipped at once. It is not
                    ' added to the results, does not advance overall progress and is not checked
                    ' for cancellation.
                    If importItem.DestSettings.MediaId Is Nothing Then
                        ' no media ID, therefore file was not previously imported nor written to database yet ..
                        ' someone has possibly deleted the media item from the database while the import thread was running
                        importItem.Status = MediaImportItem.StatusEnum.Failed
                        If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                        importItem.Result.Comments.Add("Skipping " + importItem.SourceSettings.ForceItemTitle + " due to missing media ID")
                    Else
                        ' The item is added to the results before it is imported. Later status and
                        ' comment changes are made on that same item.
                        addResultDelegate(importItem, i)

                        ' A .zip file counts as a module package only outside external playout.
                        ' This matches the .zip extension added in GetAllowedAudioExtensions.
                        isModulePackage = isExternalPlayout = False AndAlso Path.GetExtension(If(importItem.ResolvedMediaFile, "")).ToLower() = ".zip"
                        If isModulePackage Then
                            ' is a module package ..
                            If importTransportFileParams.Progress Is Nothing Then importTransportFileParams.Progress = New ProgressClass() With {.MultiLine = True}
                            ItemProgress = importTransportFileParams.Progress
                            importTransportFileParams.PrepareProgress(MyriadDatabase, importItem.MediaFile)
                            importTransportFileParams.Settings = importItem.DestSettings
                            ' Scheduling inhibition is forced only when the wizard asks for it.
                            ' Otherwise the item's own setting stays as it is.
                            If Me.SetSchedulingInhibited Then importTransportFileParams.Settings.ForceSchedulingInhibited = Me.SchedulingInhibited
                            importResult = Await MyriadDatabase.Media.ImportTransportFileAsync(importItem.DestSettings.MediaId.Value, importItem.ResolvedMediaFile, importTransportFileParams, True)

                            ' A package has its own failure check because both outcomes jump to
                            ' continuePoint and skip the shared check after the media branch.
                            If importResult.Success = False Then
                                importItem.Status = MediaImportItem.StatusEnum.Failed
                                If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                                importItem.Result.Comments.Add(importResult.FailureReason)
                                GoTo continuePoint
                            End If

                            ' Yielding after each successful import lets other queued work, such
                            ' as UI updates, run between items.
                            Await Task.Yield()

                            importItem.DidImport = True
                            importCount += 1

                            GoTo continuePoint
                        Else
                            ' is a media file ..
                            importParams.InformationFilename = Nothing

                            ' get display name ..
                            displayName = Path.GetFileName(importItem.MediaFile)
                            ' The file name is used as the display name unless it is blank or the
                            ' existence check fails. In that case the forced title is used, with
                            ' the artists added when present, for example "Title - Artist".
                            ' Comparing with "" treats Nothing as empty.
                            If String.IsNullOrWhiteSpace(displayName) OrElse CheckFileExists(displayName) = False Then
                                If importItem.DestSettings.ForceItemTitle > "" Then
                                    displayName = importItem.DestSettings.ForceItemTitle
                                    If importItem.DestSettings.ArtistsSummary > "" Then displayName &= " - " + importItem.DestSettings.ArtistsSummary
                                End If
                            End If

                            ' The item progress is chosen once per run: a tracker in remote mode,
                            ' a new ProgressClass locally, or the importer's existing
                            ' ItemProgress.
                            If importParams.Progress Is Nothing Then
                                If Me.UseExistingItemProgress = False Then
                                    If Me.IsRemoteMode Then
                                        importParams.Progress = New MyriadMediaEngineCore6.ProgressClassTracker()
                                    Else
                                        importParams.Progress = New ProgressClass()
                                    End If
                                Else
                                    importParams.Progress = Me.ItemProgress
                                End If
                                importParams.Progress.MultiLine = (isExternalPlayout = False)
                            End If

                            ' Progress is prepared for each item only when the importer has its
                            ' own progress. With UseExistingItemProgress, the caller's progress is
                            ' left as it is.
                            If Me.UseExistingItemProgress = False Then
                                importParams.PrepareProgress(Me.MyriadDatabase, displayName)
                                ItemProgress = importParams.Progress
                            End If

                            importParams.Settings = importItem.DestSettings
                            If Me.SetSchedulingInhibited Then importParams.Settings.ForceSchedulingInhibited = Me.SchedulingInhibited
                            ' In update mode the audio import is not called. The stored item is
                            ' read, or a blank item with the same ID is created. The import
                            ' options are applied at its current location, and the item is written
                            ' back. A successful write is then turned into a successful result.
                            If Me.UpdateExistingMediaMode Then
                                ' update existing media item ..
                                Dim existingItem As MediaItem = MyriadDatabase.Media.ReadEntireItem(importItem.DestSettings.MediaId.Value, CType(0, MediaItemExtraInfoEnum), True)
                                If existingItem Is Nothing Then existingItem = New MediaItem(importItem.DestSettings.MediaId.Value)
                                MyriadDatabase.Media.ApplyImportParamsToMediaItem(existingItem, importParams, existingItem.MediaLocation)
                                ' A blank title falls back to the resource's new-media text, so
                                ' the written item always has a title.
                                If String.IsNullOrWhiteSpace(existingItem.ItemTitle) Then existingItem.ItemTitle = My.Resources.DatabaseResources.NewMediaText
                                Dim writeItemFlags = MyriadMedia.WriteMediaItemFlags.None
                                If Me.WriteUpdatedMetadataToFile Then writeItemFlags = writeItemFlags Or MyriadMedia.WriteMediaItemFlags.WriteMetadataToFile
                                If silentMode Then writeItemFlags = writeItemFlags Or MyriadMedia.WriteMediaItemFlags.SilentMode
                                ' All additional-info bits (&HFFFF) are passed, so every section
                                ' of the item is written.
                                If MyriadDatabase.Media.WriteItem(existingItem, CType(&HFFFF, MediaItemAdditionalInfoEnum), writeItemFlags) Then
                                    importResult = New MyriadMedia.ImportMediaFileResult() With {.Success = True, .MediaItem = existingItem}
                                Else
                                    importItem.Status = MediaImportItem.StatusEnum.Failed
                                    If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                                    importItem.Result.Comments.Add("The existing Media Item could not be updated before re-importing the media file.")
                                    GoTo continuePoint
                                End If
                            Else
                                ' import new media item ..
                                importResult = Await MyriadDatabase.Media.ImportMediaFileAsync(importItem.DestSettings.MediaId.Value, importItem.ResolvedMediaFile, importParams, True)
                            End If
                        End If

                        ' This shared check covers the update and new-import paths. A failure
                        ' keeps the engine's reason as a comment.
                        If importResult.Success = False Then
                            importItem.Status = MediaImportItem.StatusEnum.Failed
                            If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                            importItem.Result.Comments.Add(importResult.FailureReason)
                            GoTo continuePoint
                        End If

                        Await Task.Yield()

                        importItem.DidImport = True
                        importCount += 1

' Both success and failure paths meet here. Status is set only for items that have not failed, and
' parse errors turn success into ImportedWithErrors.
continuePoint:
                        ' see if there was parse errors ..
                        If importItem.Status <> MediaImportItem.StatusEnum.Failed Then importItem.Status = If(HasItems(importItem.ParseErrors), MediaImportItem.StatusEnum.ImportedWithErrors, Nothing)

                        ' Extra metadata and the move to Imported happen only for items that did
                        ' not fail. The move also needs writeUpdate.
                        If importItem.Status <> MediaImportItem.StatusEnum.Failed Then

                            ' (if we have a dynamic list) set extra properties from list
                            If Me.DynamicListFieldsEnabled OrElse importItem.DestSettings.HasCustomValues OrElse isExternalPlayout Then
                                ' An update is skipped only in local playout, with no list-file
                                ' row, when every forced field is empty or zero. A <= "" test is
                                ' true for Nothing or an empty string. For example, a single ISRC
                                ' value is enough to force the update.
                                Dim needItemUpdate As Boolean = True
                                If isExternalPlayout = False AndAlso importItem.ListFileRow Is Nothing AndAlso importItem.DestSettings.ForceImage <= "" AndAlso importItem.DestSettings.Copyright.Address <= "" AndAlso importItem.DestSettings.Copyright.Composer <= "" AndAlso importItem.DestSettings.Copyright.CopyrightTitle <= "" AndAlso importItem.DestSettings.Copyright.ISRC <= "" AndAlso importItem.DestSettings.Copyright.License <= "" AndAlso importItem.DestSettings.Copyright.Lyricist <= "" AndAlso Not (importItem.DestSettings.Copyright.MusicDuration > TimeSpan.Zero) AndAlso importItem.DestSettings.Copyright.Performer <= "" AndAlso importItem.DestSettings.Copyright.Promoter <= "" AndAlso importItem.DestSettings.Copyright.PRS <= "" AndAlso importItem.DestSettings.Copyright.Publisher <= "" AndAlso importItem.DestSettings.Copyright.RecordingNumber <= "" AndAlso importItem.DestSettings.Copyright.RecordLabel <= "" AndAlso Not (importItem.DestSettings.Copyright.StartOffset > TimeSpan.Zero) AndAlso Not (importItem.DestSettings.Copyright.TotalDuration > TimeSpan.Zero) AndAlso importItem.DestSettings.ForceCopyrightCustom1 <= "" AndAlso importItem.DestSettings.ForceCopyrightCustom2 <= "" AndAlso importItem.DestSettings.ForceCopyrightCustom3 <= "" AndAlso importItem.DestSettings.ForceCopyrightCustom4 <= "" AndAlso HasItems(importItem.DestSettings.CustomFields) = False AndAlso importItem.DestSettings.ForceFirstNote <= "" AndAlso importItem.DestSettings.ForceDisplayAs <= "" AndAlso importItem.DestSettings.ForceDisplayBy <= "" AndAlso importItem.DestSettings.ForceFirstReleaseYear <= 0 Then needItemUpdate = False
                                If needItemUpdate Then
                                    ' For packages this is the result of the transport import, and
                                    ' for media files it is the result of the import or update.
                                    Dim resultItem As MediaItem = importResult.MediaItem
                                    Dim dirty = False
                                    If importItem.DestSettings.ForceImage > "" Then
                                        ' A new image is numbered one past the item's current
                                        ' image count. For example, with 2 images it gets position
                                        ' 3. The image is added only when the import returns one.
                                        Dim newImage = Me._MyriadDatabase.Media.ImportImageForMediaItem(importItem.DestSettings.MediaId.Value, importItem.DestSettings.ForceImage, resultItem.ImageLocations.Count + 1, False)
                                        If newImage IsNot Nothing Then
                                            resultItem.ImageLocations.Add(newImage)
                                            dirty = True
                                        End If
                                    End If
                                    ' Or rather than OrElse is used, so each step always runs even
                                    ' after an earlier step has already set dirty. Comparison
                                    ' binds tighter than Or, so the list-file count is tested
                                    ' against 0 first.
                                    dirty = dirty Or importItem.DestSettings.ApplyToMediaItem(resultItem)
                                    If importItem.ListFileRow IsNot Nothing Then dirty = dirty Or SetDynamicListFileProperties(importItem, resultItem) > 0
                                    If isExternalPlayout Then dirty = dirty Or ApplyForExternalPlayoutMode(importItem, resultItem)
                                    ' The item is written only if something changed. A failed
                                    ' write adds a comment but leaves the item counted as
                                    ' imported.
                                    If dirty AndAlso Me.MyriadDatabase.Media.WriteItem(resultItem, CType(&HFFFF, MediaItemAdditionalInfoEnum), MyriadMedia.WriteMediaItemFlags.None) = False Then
                                        If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                                        importItem.Result.Comments.Add("The file imported, but some additional fields may not have been set as the MediaItem could not be saved.")
                                    End If
                                End If
                            End If

                            ' move media file from "Incoming" to "Imported" folder ..
                            If writeUpdate Then MoveItemToImported(importItem)

                        End If

                        ' update progress ..
                        lastOverallPercProgress += overallPercToAdd
                        ' The UI is updated only when the whole-number percent changes. For
                        ' example, with 300 items each adding about 0.33, this happens about every
                        ' third item.
                        overallPercProgress_Int32 = CInt(Int(lastOverallPercProgress))
                        If overallPercProgress_Int32 <> lastOverallPercProgress_Int32 Then
                            TotalImportProgress.CurrentActionProgress = lastOverallPercProgress
                            lastOverallPercProgress_Int32 = overallPercProgress_Int32
                        End If

                        ' Cancellation is checked after each item is finished. The last item never
                        ' triggers an early exit.
                        If Me.Status = ImporterStatusEnum.Cancelling AndAlso i < items.Count Then Exit For

                    End If
                Next

                ' all done ..
                If Me.Status = ImporterStatusEnum.Cancelling Then
                    ' On cancellation, status becomes Cancelled, the report is built and the event
                    ' is raised. Status is then set to Idle like any finished run.
                    Me.Status = ImporterStatusEnum.Cancelled

                    ' generate report ..
                    GenerateReport()

                    ' raise event ..
                    RaiseEvent Cancelled(Me, EventArgs.Empty)
                End If
                Me.Status = ImporterStatusEnum.Idle

                _LastImportDate = Now

                ' The count covers only items with DidImport set, including ones imported with
                ' parse errors.
                Return importCount

            End If

        End Function

        ''' <summary>
        ''' The category read runs while custom fields are awaited. Allowed extensions are worked
        ''' out only after both finish.
        ''' </summary>
        Public Async Function InitialiseAsync() As Task
            ' The category read starts before the custom fields are awaited, so the two run at the
            ' same time.
            Dim taskList As List(Of Task) = New List(Of Task) From {
                Me.ReadCategoriesAsync()
            }

            Me.CustomFields = Await Me.MyriadDatabase.ReadMediaCustomFieldTypesAsync()

            Await Task.WhenAll(taskList.ToArray())

            ' This runs after both reads have finished. It depends only on the playout mode.
            Me.GetAllowedAudioExtensions()
        End Function

        ''' <summary>
        ''' Sets the media file kinds that can be imported: the audio formats read directly, those
        ''' decoded by the system's media codecs and, outside external playout, module packages.
        ''' </summary>
        Private Sub GetAllowedAudioExtensions()
            Dim extensions As New List(Of String) From {".wav", ".mp3", ".mp2", ".ogg", ".wma", ".opus", ".flac", ".snd", ".aac", ".m4a", ".mp4"}
            ' Module packages (.zip) are allowed only when playout is not external. This matches
            ' the package test in the import loop.
            If Not Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Then extensions.Add(".zip")
            Me.AllowedAudioExtensions = extensions.ToArray
        End Sub

        ''' <summary>
        ''' Moves the item's source file into the Imported folder beside it, replacing a file of the
        ''' same name there. A failure is noted in the item's result.
        ''' </summary>
        Private Sub MoveItemToImported(importItem As MediaImportItem)
            ' Nothing happens when the source path is empty or the file is already gone.
            If String.IsNullOrWhiteSpace(importItem.MediaFile) OrElse Not File.Exists(importItem.MediaFile) Then Return
            Try
                ' The folder is named Imported and sits beside the source file. CreateDirectory
                ' does nothing if the folder already exists.
                Dim importedFolder As String = Path.Combine(Path.GetDirectoryName(importItem.MediaFile), "Imported")
                IO.Directory.CreateDirectory(importedFolder)
                Dim destination As String = Path.Combine(importedFolder, Path.GetFileName(importItem.MediaFile))
                ' File.Move throws when the destination exists, so any older copy is deleted
                ' first.
                If File.Exists(destination) Then File.Delete(destination)
                File.Move(importItem.MediaFile, destination)
            Catch ex As Exception
                If importItem.Result Is Nothing Then importItem.Result = New MediaImportItem.ImportResult()
                importItem.Result.Comments.Add(String.Format("The source file could not be moved to the Imported folder: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Sets the item's custom fields from the list row's columns named like a custom field of the
        ''' database (case ignored). Returns how many fields changed.
        ''' </summary>
        Private Function SetDynamicListFileProperties(importItem As MediaImportItem, resultItem As MediaItem) As Integer
            Dim row = importItem.ListFileRow
            ' Nothing is set when there is no row, the row has no list file, or no custom field
            ' types were loaded by InitialiseAsync.
            If row?.ListFile Is Nothing OrElse Not HasItems(Me.CustomFields) Then Return 0
            Dim changed As Integer
            For Each cell In row.Cells
                ' Each cell is matched to its header by column index. Cells with no header or a
                ' blank value are ignored.
                Dim header = row.ListFile.Headers.FirstOrDefault(Function(h) h.Index = cell.ColumnIndex)
                If header Is Nothing OrElse String.IsNullOrWhiteSpace(cell.Value) Then Continue For
                ' A header caption matches a custom field description regardless of case, for
                ' example "Genre" and "GENRE". The first matching field is used.
                Dim fieldType = Me.CustomFields.FirstOrDefault(Function(f) String.Equals(f.Description, header.Caption, StringComparison.OrdinalIgnoreCase))
                If fieldType Is Nothing Then Continue For
                ' The dictionary is keyed by custom field type and is created when the item has
                ' none.
                If resultItem.CustomFields Is Nothing Then resultItem.CustomFields = New Dictionary(Of Integer, String)
                Dim current As String = Nothing
                ' A field is counted only when it is new or its value differs. If the field
                ' already holds "Rock" and the cell also says "Rock", nothing changes.
                If Not resultItem.CustomFields.TryGetValue(fieldType.FieldType, current) OrElse current <> cell.Value Then
                    resultItem.CustomFields(fieldType.FieldType) = cell.Value
                    changed += 1
                End If
            Next
            Return changed
        End Function

        ''' <summary>
        ''' In external playout the audio stays where it is: the item is pointed at its source file.
        ''' True when that changed the item.
        ''' </summary>
        Private Function ApplyForExternalPlayoutMode(importItem As MediaImportItem, resultItem As MediaItem) As Boolean
            Dim sourceFile As String = importItem.ResolvedMediaFile
            ' The comparison ignores case, so a path that differs only in letter case is not
            ' treated as a change.
            If String.IsNullOrWhiteSpace(sourceFile) OrElse String.Equals(resultItem.MediaLocation, sourceFile, StringComparison.OrdinalIgnoreCase) Then Return False
            resultItem.MediaLocation = sourceFile
            Return True
        End Function

    End Class
End Namespace
