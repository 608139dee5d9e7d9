' Replaces the content of an existing media item with a file picked up by an importer group. It
' first checks that the item exists, that ApplicationUser may edit it and, for audio or video
' whose content state is unknown, that its current file is not locked. ZIP files go through the
' transport-file import and other recognised media through the media-file import. Both paths
' snapshot the old item's images, advert lines and details, delete the item, and then import into
' the same MediaId with parameters built from those details and the group's overrides. The Boolean
' result is True only when the import itself reports success.
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Data
Imports GaldeLio.MyriadDatabaseCore6.Playlists
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports MyriadMedia
Imports System.Timers
Imports System.Data.SqlClient
Imports GaldeLio.Multimedia6

Namespace ImporterGroups
Partial Public Class ImporterGroup
    Implements INotifyPropertyChanged
    Implements IProgress(Of FluentFTP.FtpProgress)
    Implements IProgress(Of Single)
    Implements IDisposable

    ''' <summary>
    ''' Every early exit returns False, some after logging, notifying or moving the source file. A
    ''' Nothing item returns False with no log entry at all.
    ''' </summary>
    Private Async Function CheckFileAgainstMediaIdAsync(importItem As ImportItem) As Task(Of Boolean)

        If importItem Is Nothing Then Return False

        Dim oDebug As New DebugClass("CheckFileAgainstMediaIdAsync")
        oDebug.Append($"filename:{importItem.Filename}, mediaId:{importItem.MediaId}")

        'Get a ref to the target media:
        Dim oMedia As MediaItem
        ' The item is read in full before anything is deleted, because its images, details and
        ' advert lines are taken from this in-memory copy after the delete. A missing item ends
        ' the check with False and sends no notification.
        oMedia = _MyriadDatabase.Media.ReadEntireItem(importItem.MediaId, True)
        If oMedia Is Nothing Then
            oDebug.Exit("CheckFileAgainstMediaId:Exit - Invalid Media")
            Return False
        End If

        'Get the AdvertLineList first as we need this after deleting the original or when not deleting:
        Dim oAdvertLines As List(Of AdvertLine) = Nothing
        ' Without edit rights the file is logged and notified as a failed import, and it is moved
        ' to the failed folder only when the group's MoveFileOnFailure setting is on.
        If DbCoreShared.CanEditMediaItem(importItem.MediaId, ApplicationUser, True) Then
            'OK to integrate adverts
        Else
            'User can't edit adverts - don't integrate them anyway.
            AddToLog(String.Format(My.Resources.ImporterGroupResources.CannotImport0IntoMediaId1AutoimporterDoesNotHaveDirectoryPermissionsToEditThatDestinationMediaText, importItem.Filename, importItem.MediaId))
            SendNotification(NotificationTypeEnum.AutoImporterImportFailed, importItem.Filename, importItem.MediaId, My.Resources.ImporterGroupResources.NoWritePermissionToThatMediaFileMovedToFailedSubfolderText)
            If Settings.MoveFileOnFailure Then
                MoveFileToFailed(importItem.Filename)
            End If
            oDebug.Exit("CheckFileAgainstMediaId:Exit - no 'Write' permission")
            Return False
        End If


        'Currently adverts can be written to the DB by myself while playing (for automated scheduling) so check if media is in use:
        Dim sFilename As String = IO.Path.GetFileName(importItem.Filename)
        ' Only audio and video items whose content state is still Unknown are tested for a lock on
        ' MediaLocation. A locked file sends a retryable notification, and unlike the permission
        ' failure, the source file is not moved.
        Select Case oMedia.ContentType
            Case MyriadCore6.MediaContentTypesEnum.Audio, MyriadCore6.MediaContentTypesEnum.Video
                If oMedia.ContentExists = ContentExistsEnum.Unknown Then
                    oDebug.Append($"Checking if media item location is locked '{oMedia.MediaLocation}'")
                    If IsFileLocked(oMedia.MediaLocation) Then
                        AddToLog(String.Format(My.Resources.ImporterGroupResources.CannotImport0IntoMedia1CurrentMediaInUseLockedByAnApplicationText, importItem.Filename, importItem.MediaId))
                        SendNotification(NotificationTypeEnum.AutoImporterImportRetryable, importItem.Filename, importItem.MediaId, My.Resources.DatabaseResources.CurrentMediaInUseLockedByAnApplicationImportWillBeReTriedText)
                        oDebug.Exit("CheckFileAgainstMediaId:Exit - Media is in use/locked by another application")
                        Return False
                    End If
                End If
            Case Else
                'No problem
        End Select

        'OK, does the import destination media contain life audio?
        'YES - Confirm deletion and then replace it:
        'NO - Just add the new audio/video media

        Dim oSettings As GroupSettings
        oSettings = Settings

        Dim bAllowImport As Boolean
        bAllowImport = True
        Dim sNonImportReason As String
        sNonImportReason = ""
        ' The extension is upper-cased, so .zip, .Zip and .ZIP all reach the same case. CUE files
        ' return False silently. ZIP files are handled and returned entirely inside their case.
        ' Every other extension only sets bAllowImport and sNonImportReason for the shared code
        ' below.
        Select Case UCase(IO.Path.GetExtension(importItem.Filename))
            Case ".CUE"
                'Skip now:
                oDebug.Exit($"Skipping CUE file")
                Return False
            Case ".ZIP"
                ' Temporary copies of the old item's images. They are re-attached after the
                ' import: always on success, and on failure when the old length was not negative.
                Dim lvaImagesToSave As New List(Of String)
                oDebug.Append($"CheckFileAgainstMediaId: - Importing '{sFilename}' into Media {importItem.MediaId}")
                AddToLog(String.Format(My.Resources.DatabaseResources.Importing0IntoMedia1Text, sFilename, importItem.MediaId))

                If oMedia IsNot Nothing Then
                    If Settings.PreserveExistingDetails Then
                        'Retain the local Media Images as as the destination may already contain them,
                        'And the auto-importer normally deletes the Media image and re-writes it,
                        'Although this may not work if an FTP location:
                        If oMedia.ImageLocations.Count > 0 Then
                            Dim oSourceImages As List(Of String)
                            oSourceImages = oMedia.ImageLocations.Select(Function(mi) mi.Location).ToList

                            For Each sImage In oSourceImages
                                Try
                                    Dim sDestinationFilename As String
                                    ' Each image is copied into the system temp folder under its
                                    ' own file name, replacing any file of that name already
                                    ' there. An image that cannot be copied is skipped without
                                    ' notice and so is not restored.
                                    sDestinationFilename = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetFileName(sImage))
                                    System.IO.File.Copy(sImage, sDestinationFilename, True)
                                    lvaImagesToSave.Add(sDestinationFilename)
                                Catch ex As Exception
                                End Try
                            Next
                        End If

                    End If
                    If Settings.PreserveExistingSchedulingDetails Then
                        'We need to retain the existing transition timings as they may have been entered manually:
                        If oMedia.ItemType = MediaItemTypes.Advert Then
                            'Try to get the advert lines so we can duplicate them in the new item:
                            oAdvertLines = Await _MyriadDatabase.AdvertsStorage.ReadAllAdvertLinesAsync(oMedia.MediaId, 0, True)
                            'NB: If there were NO advertline items, ReadAllAdvertLines returns an instantiated EMPTY list. If there's an error, or the Media ContentType is NOT ADVERT, it returns Nothing AFAIK
                            If (oAdvertLines IsNot Nothing) AndAlso (oAdvertLines.Count = 0) Then
                                'No record - don't add one:
                                oAdvertLines = Nothing
                            End If

                        End If
                    End If

                    ' With an external progress object, the caption is cleared and the action list
                    ' is reset through DispatchService before the delete step is added. Otherwise
                    ' a fresh ProgressClass is created just for the delete.
                    If _UsingExternalProgress AndAlso (Progress IsNot Nothing) Then
                        Progress.MultiLineCaption = ""
                        DispatchService.Invoke(AddressOf Me.ClearActionList)
                        Progress.AddAction(String.Format(My.Resources.ImporterGroupResources.DeletingExistingMediaId0Text, importItem.MediaId))
                    Else
                        Progress = New ProgressClass(String.Format(My.Resources.ImporterGroupResources.DeletingExistingMediaId0Text, importItem.MediaId))
                    End If
                    ' The old item is deleted before importing into the same MediaId. A False
                    ' result returns False with a will-retry log entry, no notification and no
                    ' move of the source file.
                    Dim bDeleted As Boolean = Await _MyriadDatabase.Media.DeleteItemAsync(importItem.MediaId, Progress, True)
                    ' A locally created progress object is dropped here, so the import step below
                    ' builds its own.
                    If Not _UsingExternalProgress Then
                        Progress = Nothing
                    End If
                    If bDeleted = False Then
                        'Only write to the log if FAILED or WARNING condition
                        oDebug.Append($"CheckFileAgainstMediaId:- Failed to delete Media {importItem.MediaId}")
                        AddToLog(String.Format(My.Resources.ImporterGroupResources.CouldntDeleteExistingMedia0WillRetryText, importItem.MediaId))
                        oDebug.Exit("Couldn't delete existing media item")
                        Return False
                    End If
                End If

                ' The import caption here uses the item's DisplayName, while the non-ZIP path uses
                ' the bare file name.
                If _UsingExternalProgress AndAlso (Progress IsNot Nothing) Then
                    DispatchService.Invoke(AddressOf Me.AddActionList)
                    Progress.MultiLineCaption = $"{String.Format(My.Resources.ImporterGroupResources.ValueInto1Text, importItem.DisplayName, importItem.MediaId)}"
                Else
                    Progress = New ProgressClass() With {.MultiLineCaption = $"{String.Format(My.Resources.ImporterGroupResources.ValueInto1Text, importItem.DisplayName, importItem.MediaId)}"}
                End If

                ' Settings are filled in a fixed order: preserved details, then advert lines, then
                ' per-item forced values, then SetOverrides. Any later assignment to the same
                ' setting replaces an earlier one.
                Dim oParameters As New MyriadMedia.ImportTransportFileParams

                ' Old details are copied only when the old item's TotalLength is not negative and
                ' the group preserves at least something. A negative length skips both preserve
                ' calls.
                If (oMedia IsNot Nothing) AndAlso (oMedia.TotalLength >= TimeSpan.Zero) AndAlso (Settings.PreserveAnyDetails) Then

                    If Settings.PreserveExistingDetails Then
                        PreserveExistingDetails(oParameters.Settings, oMedia)
                    End If
                    If Settings.PreserveExistingSchedulingDetails Then
                        PreserveExistingSchedulingDetails(oParameters.Settings, oMedia)
                    End If

                End If

                ' Called regardless of group settings. oAdvertLines is still Nothing unless the
                ' scheduling-details branch read a non-empty list.
                PreserveExistingAdvertLines(oParameters.Settings, oMedia, oAdvertLines)

                ' In Visual Basic a Nothing string compares equal to an empty string, so this test
                ' is True only for a non-empty OriginalLocation. The same holds for the
                ' ForceItemTitle test below.
                If importItem.OriginalLocation > "" Then
                    oParameters.Settings.ForceOriginalMediaLocation = importItem.OriginalLocation
                End If

                'Override the coded title?
                If importItem.ForceItemTitle > "" Then
                    oParameters.Settings.ForceItemTitle = importItem.ForceItemTitle
                End If

                ' Only Nothing is skipped here; an empty artist collection is still assigned and
                ' replaces the artists.
                If importItem.ForceArtists IsNot Nothing Then
                    'Override any Artists list with the one specified by the FTP Listing file:
                    oParameters.Settings.ForceArtistNames = importItem.ForceArtists
                End If

                'Add in any overrides for this particular group:
                SetOverrides(oParameters.Settings, importItem.Filename, importItem.MediaId)

                ' Normalisation is overridden only when the group asks for it. Peak and RMS also
                ' pass the group's level in dB converted to Single, while NoNormalisation only
                ' disables it. A mode outside these three leaves the parameter defaults.
                If Settings.UseOverrideNormalisation Then
                    Select Case Settings.NormaliseMode
                        Case NormaliseModeEnum.NoNormalisation
                            oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Disabled
                        Case NormaliseModeEnum.Peak
                            oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Peak
                            oParameters.NormaliseOverridedB = CSng(Settings.NormaliseLevelPeakdB)
                        Case NormaliseModeEnum.RMS
                            oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Rms
                            oParameters.NormaliseOverridedB = CSng(Settings.NormaliseLevelRMSdB)
                    End Select
                End If

                ' AutoTop is added only when the group does not override it and the database-wide
                ' import setting is on. For example, UseOverrideAutoTop False with
                ' ImportAudioAutoTop True sets the flag, while UseOverrideAutoTop True never sets
                ' it here.
                If Not Settings.UseOverrideAutoTop AndAlso _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
                    oParameters.Flags = oParameters.Flags Or MyriadMedia.ImportTransportFileParams.ImportFlags.AutoTop
                End If

                ' Progress is whichever object was prepared above, either the external one or the
                ' new local one.
                With oParameters
                    .Progress = Progress
                    .SourceFileLocation = importItem.OriginalLocation
                    .SourceFileNotes = importItem.OriginalLocationNotes
                End With
                Dim oResult As MyriadMedia.ImportMediaFileResult
                oResult = Await _MyriadDatabase.Media.ImportTransportFileAsync(importItem.MediaId, importItem.Filename, oParameters, True)
                If oResult.Success Then
                    'Need to import the media Image to the new item:
                    For iCounter = 0 To lvaImagesToSave.Count - 1
                        _MyriadDatabase.Media.ImportImageForMediaItem(importItem.MediaId, lvaImagesToSave(iCounter), iCounter, True)
                        Try
                            DFSDelete(lvaImagesToSave(iCounter))
                        Catch ex As Exception
                            'Don't care if deletion failed
                        End Try
                    Next

                    ' The timestamp and MediaId are kept on this object and also written through
                    ' ImporterGroupStorage under Reference. That storage call is not awaited, so
                    ' the method carries on before the write completes.
                    LastSuccessfulImportDateUtc = Date.UtcNow
                    LastSuccessfulImportMediaId = importItem.MediaId
                    _MyriadDatabase.ImporterGroupStorage.WriteImporterLastSuccessfulImportAsync(Reference, LastSuccessfulImportDateUtc, LastSuccessfulImportMediaId, True)

                    Dim oBuilder As New StringBuilder

                    If oResult.MediaItem IsNot Nothing Then
                        ' TimeSpan format "g" is the short general form; for example 3 minutes
                        ' 25.5 seconds gives 0:03:25.5. Without a result item, the notification
                        ' text is empty.
                        oBuilder.AppendLine($"{String.Format(My.Resources.ImporterGroupResources.NewMediaDurationColon0Text, oResult.MediaItem.TotalLength.ToString("g"))}")
                    End If
                    SendNotification(NotificationTypeEnum.AutoImporterImportSuccess, importItem.Filename, importItem.MediaId, oBuilder.ToString)
                Else
                    AddToLog(String.Format(My.Resources.ImporterGroupResources.FailedImporting0IntoMediaId1Colon2Text, sFilename, importItem.MediaId, oResult.FailureReason))
                    If Settings.MoveFileOnFailure Then
                        MoveFileToFailed(importItem.Filename)
                    End If
                    SendNotification(NotificationTypeEnum.AutoImporterImportFailed, importItem.Filename, importItem.MediaId, If(oResult.FailureReason, ""))

                    ' After a failed import, the old record read before the delete is written back
                    ' when its length was not negative. If CheckContentExists now finds no
                    ' content, start and end are zeroed and timings rechecked first. WriteItem
                    ' then bypasses security and runs silently.
                    If oMedia.TotalLength >= TimeSpan.Zero Then
                        oMedia.CheckContentExists()
                        If oMedia.ContentExists = ContentExistsEnum.NoContent Then
                            oMedia.MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
                            oMedia.CheckTimings()
                        End If
                        _MyriadDatabase.Media.WriteItem(oMedia, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.BypassSecurity Or MyriadMedia.WriteMediaItemFlags.SilentMode)

                        ' The saved images are re-attached to the rewritten record in the same way
                        ' as on success.
                        For iCounter = 0 To lvaImagesToSave.Count - 1
                            _MyriadDatabase.Media.ImportImageForMediaItem(importItem.MediaId, lvaImagesToSave(iCounter), iCounter, True)
                            Try
                                DFSDelete(lvaImagesToSave(iCounter))
                            Catch ex As Exception
                                'Don't care if deletion failed
                            End Try
                        Next
                    End If
                End If

                ' A locally created progress object is released; an external one is left in place.
                If Not _UsingExternalProgress Then
                    Progress = Nothing
                End If

                'Telemetry:
                Dim oProperties As Dictionary(Of String, String) = GetMetricsProperties()
                ' CInt of a Boolean in Visual Basic gives -1 for True and 0 for False, so the
                ' result metric is -1 on success and 0 on failure.
                Dim oMappings As New Dictionary(Of String, Double) From {
                    {"result", CInt(oResult.Success)}
                }
                ' ZIP imports are tracked as ImportedTransportFile, and other files as
                ' ImportedMediaFile further down.
                _ObjectWatcher.TrackEvent("ImportedTransportFile", oProperties, oMappings)

                oDebug.Exit($"Success: {oResult.Success}")
                Return oResult.Success
            Case Else
                Dim oMediaType As AudioFormat.FormatTypeEnum
                ' The format type comes from the file extension alone. An unknown type refuses the
                ' import and records a reason.
                oMediaType = MultimediaMethods.GetAudioFormatTypeFromFileExtension(importItem.Filename)
                If oMediaType = AudioFormat.FormatTypeEnum.FormatUnknown Then
                    bAllowImport = False
                    sNonImportReason = My.Resources.DatabaseResources.MediaFileExtensionNotRecognisedText
                ElseIf If(MultimediaMethods.ReadAudioFileLength(importItem.Filename)?.Result, TimeSpan.FromSeconds(-1)) < TimeSpan.Zero Then
                    bAllowImport = False
                    sNonImportReason = My.Resources.DatabaseResources.MediaHasNoContentText
                ElseIf (oMediaType <> AudioFormat.FormatTypeEnum.MfCompatible) AndAlso
                                       StringWillConvertToASCII(importItem.Filename) AndAlso
                                       (GetFileLength(importItem.Filename) > 4096) Then
                    'Not a valid transport file: NOW WE DO NEED TO READ THIS IN ADVANCE as it may contain multiple audio streams:
                    Dim oFormat As AudioFormat = Nothing
                    ' For a file that is not MF-compatible, has a name convertible to ASCII and is
                    ' over 4096 bytes, the format is read at this point. A read failure is ignored
                    ' and the import still goes ahead.
                    Try
                        oFormat = MultimediaMethods.ReadAudioFormatFromAudioFile(importItem.Filename)
                    Catch ex As Exception
                    End Try
                End If
        End Select
        ' Reached only from the Case Else branch, since CUE and ZIP both return inside their own
        ' cases.
        If bAllowImport Then
            oDebug.Append($"Checking AudioFileLength '{importItem.Filename}'")
            MultimediaMethods.ReadAudioFileLength(importItem.Filename)
            oDebug.Append($"CheckFileAgainstMediaId:- Importing '{sFilename}' into Media {importItem.MediaId}")
            AddToLog(String.Format(My.Resources.DatabaseResources.Importing0IntoMedia1Text, sFilename, importItem.MediaId))

            ' The same snapshot-then-delete sequence as the ZIP branch. Here, however, an empty
            ' advert line list is passed on as read rather than turned into Nothing.
            Dim lvaImagesToSave As New List(Of String)
            If oMedia IsNot Nothing Then
                If Settings.PreserveExistingDetails Then
                    'Retain the Media Images if scheduling and it MAY already contain them,
                    'And the autoimporter deletes the Media image and re-writes it,
                    'SO - this deletes the Media image.. unless we copy it here:
                    If oMedia.ImageLocations.Count > 0 Then
                        Dim oSourceImages As List(Of String)
                        oSourceImages = oMedia.ImageLocations.Select(Function(mi) mi.Location).ToList

                        For Each sImage In oSourceImages
                            Try
                                Dim sDestinationFilename As String
                                sDestinationFilename = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetFileName(sImage))
                                System.IO.File.Copy(sImage, sDestinationFilename, True)
                                lvaImagesToSave.Add(sDestinationFilename)
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End If
                If Settings.PreserveExistingSchedulingDetails Then
                    'We need to retain the existing transition timings as they may have been entered manually:
                    If oMedia.ItemType = MediaItemTypes.Advert Then
                        'Try to get the blocks so we can duplicate them in the new item:
                        oAdvertLines = Await _MyriadDatabase.AdvertsStorage.ReadAllAdvertLinesAsync(oMedia.MediaId, 0, True)
                    End If
                End If

                If _UsingExternalProgress AndAlso (Progress IsNot Nothing) Then
                    Progress.MultiLineCaption = ""
                    DispatchService.Invoke(AddressOf Me.ClearActionList)
                    Progress.AddAction(String.Format(My.Resources.ImporterGroupResources.DeletingExistingMediaId0Text, importItem.MediaId))
                Else
                    Progress = New ProgressClass(String.Format(My.Resources.ImporterGroupResources.DeletingExistingMediaId0Text, importItem.MediaId))
                End If
                ' A failed delete ends with False and a will-retry log entry. The source file
                ' stays where it is and no notification is sent.
                Dim bDeleted As Boolean = Await _MyriadDatabase.Media.DeleteItemAsync(importItem.MediaId, Progress, True)
                If Not _UsingExternalProgress Then
                    Progress = Nothing
                End If
                If bDeleted = False Then
                    'Only write to the log if FAILED or WARNING condition
                    oDebug.Append($"CheckFileAgainstMediaId:- Failed to delete Media {importItem.MediaId}")
                    AddToLog(String.Format(My.Resources.ImporterGroupResources.CouldntDeleteExistingMedia0WillRetryText, importItem.MediaId))
                    oDebug.Exit("Couldn't delete existing item")
                    Return False
                End If
            End If

            ' Here the caption is set before AddActionList is dispatched, the reverse of the ZIP
            ' branch, and it shows the bare file name.
            If _UsingExternalProgress AndAlso (Progress IsNot Nothing) Then
                Progress.MultiLineCaption = $"{String.Format(My.Resources.ImporterGroupResources.ValueInto1Text, sFilename, importItem.MediaId)}"
                DispatchService.Invoke(AddressOf Me.AddActionList)
            Else
                Progress = New ProgressClass() With {.MultiLineCaption = $"{String.Format(My.Resources.ImporterGroupResources.ValueInto1Text, sFilename, importItem.MediaId)}"}
            End If

            ' Media-file parameters are built in a different order from the transport branch.
            ' Progress, AutoTop and normalisation come before the original location, forced title
            ' and artists. SetOverrides still runs last among the settings.
            Dim oParameters As New MyriadMedia.ImportMediaFileParams
            If (oMedia IsNot Nothing) AndAlso (oMedia.TotalLength >= TimeSpan.Zero) AndAlso (Settings.PreserveAnyDetails) Then
                If Settings.PreserveExistingDetails Then
                    PreserveExistingDetails(oParameters.Settings, oMedia)
                End If
                If Settings.PreserveExistingSchedulingDetails Then
                    PreserveExistingSchedulingDetails(oParameters.Settings, oMedia)
                End If
            End If

            PreserveExistingAdvertLines(oParameters.Settings, oMedia, oAdvertLines)

            With oParameters
                .Progress = Me.Progress 'progressbar

            End With
            If Not Settings.UseOverrideAutoTop AndAlso _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
                oParameters.Flags = (oParameters.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.AutoTop)
            End If

            If Settings.UseOverrideNormalisation Then
                Select Case Settings.NormaliseMode
                    Case NormaliseModeEnum.NoNormalisation
                        oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Disabled
                    Case NormaliseModeEnum.Peak
                        oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Peak
                        oParameters.NormaliseOverridedB = CSng(Settings.NormaliseLevelPeakdB)
                    Case NormaliseModeEnum.RMS
                        oParameters.NormaliseModeOverride = MyriadMedia.ImportItemBase.NormaliseModeOverrideEnum.Rms
                        oParameters.NormaliseOverridedB = CSng(Settings.NormaliseLevelRMSdB)
                End Select
            End If

            If importItem.OriginalLocation > "" Then
                oParameters.Settings.ForceOriginalMediaLocation = importItem.OriginalLocation
                ' Dropbox and OneDrive sources get a prefix on the stored original location; for
                ' example, show.mp3 from Dropbox becomes "Dropbox: show.mp3". Files, FTP, HTTP and
                ' Podcast keep the location unchanged.
                Select Case Me.Settings.SourceType
                    Case GroupSettings.SourceTypeEnum.Files
                    Case GroupSettings.SourceTypeEnum.FTP
                    Case GroupSettings.SourceTypeEnum.HTTP
                    Case GroupSettings.SourceTypeEnum.Podcast
                    Case GroupSettings.SourceTypeEnum.Dropbox
                        oParameters.Settings.ForceOriginalMediaLocation = "Dropbox: " + oParameters.Settings.ForceOriginalMediaLocation
                    Case GroupSettings.SourceTypeEnum.OneDrive
                        oParameters.Settings.ForceOriginalMediaLocation = "OneDrive: " + oParameters.Settings.ForceOriginalMediaLocation
                End Select

            End If


            'Override the coded title?
            If importItem.ForceItemTitle > "" Then
                oParameters.Settings.ForceItemTitle = importItem.ForceItemTitle
            End If

            If importItem.ForceArtists IsNot Nothing Then
                'Override any Artists list with the one specified by the FTP Listing file:
                oParameters.Settings.ForceArtistNames = importItem.ForceArtists
            End If

            'Add in any overrides for this particular group:
            SetOverrides(oParameters.Settings, importItem.Filename, importItem.MediaId)

            'Pass the original location in case we're importing an existing vault item:
            With oParameters
                .SourceFileLocation = importItem.OriginalLocation
                .SourceFileNotes = importItem.OriginalLocationNotes
            End With
            Dim oResult As MyriadMedia.ImportMediaFileResult
            ' The result is the same ImportMediaFileResult type as the transport import, so the
            ' success and failure handling below mirrors the ZIP branch.
            oResult = Await _MyriadDatabase.Media.ImportMediaFileAsync(importItem.MediaId, importItem.Filename, oParameters, True)
            If oResult.Success Then
                'Need to import the media Image to the new item:
                For iCounter = 0 To lvaImagesToSave.Count - 1
                    _MyriadDatabase.Media.ImportImageForMediaItem(importItem.MediaId, lvaImagesToSave(iCounter), iCounter, True)
                    Try
                        DFSDelete(lvaImagesToSave(iCounter))
                    Catch ex As Exception
                        'Don't care if deletion failed
                    End Try
                Next

                LastSuccessfulImportDateUtc = Date.UtcNow
                LastSuccessfulImportMediaId = importItem.MediaId
                _MyriadDatabase.ImporterGroupStorage.WriteImporterLastSuccessfulImportAsync(Reference, LastSuccessfulImportDateUtc, LastSuccessfulImportMediaId, True)

                Dim oBuilder As New StringBuilder
                If oResult.MediaItem IsNot Nothing Then
                    oBuilder.AppendLine($"{String.Format(My.Resources.ImporterGroupResources.NewMediaDurationColon0Text, oResult.MediaItem.TotalLength.ToString("g"))}")
                End If

                Dim sNotifyFilename As String
                ' The success notification names OriginalLocation when it is non-empty, and
                ' Filename otherwise. The failure notification below always names Filename.
                sNotifyFilename = If(importItem.OriginalLocation > "", importItem.OriginalLocation, importItem.Filename)
                SendNotification(NotificationTypeEnum.AutoImporterImportSuccess, sNotifyFilename, importItem.MediaId, oBuilder.ToString)
            Else
                AddToLog(String.Format(My.Resources.ImporterGroupResources.FailedImporting0IntoMediaId1Colon2Text, sFilename, importItem.MediaId, oResult.FailureReason))
                If Settings.MoveFileOnFailure Then
                    MoveFileToFailed(importItem.Filename)
                End If
                SendNotification(NotificationTypeEnum.AutoImporterImportFailed, importItem.Filename, importItem.MediaId, If(oResult.FailureReason, ""))

                ' As in the ZIP branch, the old record is written back after a failed import when
                ' its length was not negative. Its timings are zeroed first if it now has no
                ' content.
                If oMedia.TotalLength >= TimeSpan.Zero Then
                    oMedia.CheckContentExists()
                    If oMedia.ContentExists = ContentExistsEnum.NoContent Then
                        oMedia.MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
                        oMedia.CheckTimings()
                    End If
                    _MyriadDatabase.Media.WriteItem(oMedia, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.BypassSecurity Or MyriadMedia.WriteMediaItemFlags.SilentMode)

                    For iCounter = 0 To lvaImagesToSave.Count - 1
                        'Need to import the media Image to the new item:
                        _MyriadDatabase.Media.ImportImageForMediaItem(importItem.MediaId, lvaImagesToSave(iCounter), iCounter, True)
                        Try
                            DFSDelete(lvaImagesToSave(iCounter))
                        Catch ex As Exception
                            'Don't care if deletion failed
                        End Try
                    Next

                End If
            End If

            'Telemetry:
            Dim oProperties As Dictionary(Of String, String) = GetMetricsProperties()
            Dim oMappings As New Dictionary(Of String, Double) From {
                {"result", CInt(oResult.Success)}
            }
            _ObjectWatcher.TrackEvent("ImportedMediaFile", oProperties, oMappings)

            ' A locally created progress object is released only after telemetry, the reverse of
            ' the ZIP branch's order. An external one is left in place.
            If Not _UsingExternalProgress Then
                Progress = Nothing
            End If

            oDebug.Exit($"Success: {oResult.Success}")
            Return oResult.Success
        Else
            ' A refused file is logged, notified and optionally moved only when a reason was
            ' recorded. In every case the method returns False without deleting or changing the
            ' existing item.
            If sNonImportReason > "" Then
                AddToLog(String.Format(My.Resources.ImporterGroupResources.CouldNotImport0IntoMedia1Because2Text, sFilename, importItem.MediaId, sNonImportReason))
                SendNotification(NotificationTypeEnum.AutoImporterImportFailed, importItem.Filename, importItem.MediaId, String.Format(My.Resources.ImporterGroupResources.CouldNotImportNewAudioFileBecause0FileMovedToFailedSubfolderText, sNonImportReason))
                If Settings.MoveFileOnFailure Then
                    MoveFileToFailed(importItem.Filename)
                End If
                oDebug.Append($"CheckFileAgainstMediaId:Exit - Couldn't import new audio file {sNonImportReason}")
            End If
            oDebug.Exit("Not doing an import")
            Return False
        End If

    End Function

End Class

End Namespace
