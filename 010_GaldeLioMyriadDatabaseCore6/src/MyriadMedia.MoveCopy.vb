' Copies and moves media items between ids in the database, together with their files on disk.
' MoveItemAsync runs CopyItemAsync and then deletes the source. CopyItemAsync checks both ids, the
' destination's edit permission and the source's content, deletes any existing destination item,
' and rewrites the source record under the destination id. It then copies the source files under
' destination file names. Each early exit logs a failure to history. Success logs to history,
' raises ActionEvent and marks the optional progress action.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Audio
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports System.IO
Imports GaldeLio.Common6.Common
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows

Partial Public Class MyriadMedia
    Implements Media.IMedia, INotifyPropertyChanged

#Region "IMedia"

    ''' <summary>
    ''' Moves the item to another id: copies it there, then deletes the source. A failed copy
    ''' leaves the source as it was.
    ''' </summary>
    Public Async Function MoveItemAsync(sourceMediaId As Integer, destMediaId As Integer, Optional progress As ProgressClass = Nothing, Optional silentMode As Boolean = False) As Task(Of Boolean)
        If Not Await CopyItemAsync(sourceMediaId, destMediaId, progress, silentMode) Then Return False
        ' This runs only after a successful copy, and the move returns whatever the delete
        ' returns, so False here can leave both the new copy and the source in place.
        Return Await DeleteItemAsync(sourceMediaId, progress, silentMode)
    End Function

    ''' <summary>
    ''' Returns True only when every step succeeds. The checks run before anything is changed, so a
    ''' False from them leaves both items untouched; once the destination has been deleted, later
    ''' failures no longer do.
    ''' </summary>
    Public Async Function CopyItemAsync(sourceMediaId As Integer, destMediaId As Integer, Optional progress As ProgressClass = Nothing, Optional silentMode As Boolean = False) As Task(Of Boolean)


        '3/11/2010
        'If a file exists at the destination media location we OVERWRITE it
        'If file doesn't exist, it is written

        BRDebug.EnterMethod(String.Format("Source: {0}, Dest:{1}", sourceMediaId, destMediaId))

        ' An invalid id on either side ends the copy before any message, log entry or change.
        If Not IsMediaIdValid(sourceMediaId) Then
            BRDebug.ExitMethod("Invalid Source MediaId")
            Return False
        End If

        If Not IsMediaIdValid(destMediaId) Then
            BRDebug.ExitMethod("Invalid Dest MediaId")
            Return False
        End If

        ' Copying onto itself is refused because the destination delete further down would remove
        ' the source item.
        If sourceMediaId.Equals(destMediaId) Then

            If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.YouCannotCopyMediaItemOntoItselfText, sourceMediaId), BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

            BRDebug.ExitMethod("copy to self")
            Return False

        End If

        ' Only the destination's edit permission is checked; a refusal is logged as a failed copy
        ' but shows no box here.
        If DbCoreShared.CanEditMediaItem(destMediaId, _MyriadDatabase.CurrentUser, silentMode) = False Then

            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, My.Resources.DatabaseResources.NoPermissionsToEditDestinationItemText, DirectoryEventStatusEnum.Failure)

            BRDebug.ExitMethod("No permissions to destination mediaId")
            Return False

        End If

        ' Reuses the first action already on the progress object, or adds one, so its Success can
        ' be set at the end.
        Dim actionitem As ProgressItem = Nothing
        If progress IsNot Nothing Then
            actionitem = progress.Actions.FirstOrDefault
            If actionitem Is Nothing Then
                actionitem = New ProgressItem
                progress.AddAction(actionitem)
            End If
            actionitem.Caption = Localisation.My.Resources.GeneralResources.CopyingFilesText
        End If

        ' The whole source item is read once and then reused as the destination record by changing
        ' its fields in place.
        Dim mi As MediaItem = ReadEntireItem(sourceMediaId, silentMode)

        If mi Is Nothing Then

            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, Localisation.My.Resources.GeneralResources.SourceItemNotFoundText, DirectoryEventStatusEnum.Failure)

            BRDebug.ExitMethod("No Source Media item found")
            Return False

        End If

        Dim advert As Adverts.Advert = Nothing

        ' For adverts the advert lines are read as well, so they can be written against the new id
        ' after the item itself.
        If mi.ItemType = MyriadCore6.MediaItemTypes.Advert Then

            advert = Await MyriadDatabase.AdvertsStorage.ReadAdvertAsync(sourceMediaId, Nothing, False, silentMode)

            If advert IsNot Nothing Then advert.MediaItem = mi

        End If

        ' A negative total length is treated as an empty item that cannot be copied.
        If mi.TotalLength < TimeSpan.Zero Then

            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, Localisation.My.Resources.GeneralResources.SourceItemEmptyText, DirectoryEventStatusEnum.Failure)

            If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.MediaItem0EmptySoCannotBeCopiedTo1Text, sourceMediaId, destMediaId), BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

            BRDebug.ExitMethod("Source media item is empty")
            Return False

        End If

        ' Deleting the destination first is what makes the copy overwrite an existing item; if
        ' that delete fails nothing is written.
        Dim deleted As Boolean = Await _MyriadDatabase.Media.DeleteItemAsync(destMediaId, Nothing, silentMode)

        If Not deleted Then

            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, My.Resources.DatabaseResources.CouldntDeleteDestinationText, DirectoryEventStatusEnum.Failure)

            BRDebug.ExitMethod("Failed to delete any existing item")
            Return False

        End If

        ' The source's primary file list is taken before mi is changed, while its paths still
        ' point at the source.
        Dim _ofiles As List(Of String) = GetMediaItemFiles(sourceMediaId, LocationTypeEnum.Primary, True)

        With mi

            ' The new id and a fresh Guid give the written record its own identity instead of the
            ' source's.
            .MediaId = destMediaId

            .Guid = Guid.NewGuid

            If Not String.IsNullOrWhiteSpace(.MediaLocation) Then

                Try
                    ' Keeps just the file name of the old location; an exception is ignored and
                    ' leaves the previous value.
                    .OriginalMediaLocation = System.IO.Path.GetFileName(.MediaLocation)
                Catch ex As Exception
                End Try

            End If

            Select Case .ContentType

                ' Items of these content types keep their MediaLocation unchanged; all others get
                ' a path under the destination's base folder, keeping the old extension.
                Case 257, MyriadCore6.MediaContentTypesEnum.Executable, MyriadCore6.MediaContentTypesEnum.OtherMedia

                Case Else

                    'update the media location
                    .MediaLocation = GetMediaItemBasePath(destMediaId, LocationTypeEnum.Primary) & "\" & MyriadMedia.GetMediaItemFileTitle(destMediaId) & IO.Path.GetExtension(.MediaLocation)

                    'check for any media existing and if none check/delete/link as bad record
                    .CheckContentExists()

            End Select

            '17/5/2010
            .CreatedDateTime = Date.Now

            ' When the settings require unique external references, the copy drops its reference
            ' so it does not duplicate the source's.
            If MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique AndAlso .ExternalReference > "" Then .ExternalReference = Nothing

            If mi.IsItemTypeSchedulable Then

                Dim stations As List(Of StationInfo) = GetAllStationsWithAttributes()

                For Each st As StationInfo In stations

                    'Create skedder items
                    Dim mis As MediaItemScheduling = Nothing
                    ' Each playout station gets an entry, new or taken from the source, and every
                    ' entry has scheduling inhibited, so the copy starts unscheduled everywhere.
                    If mi.ItemScheduling.ContainsKey(st.StationId) Then
                        mis = mi.ItemScheduling(st.StationId)
                    Else
                        mis = New MediaItemScheduling(st.StationId)
                        mi.ItemScheduling.Add(st.StationId, mis)
                    End If
                    mis.SchedulingInhibited = True

                Next

            End If

        End With ' mi

        '5/7/2010
        Dim writeitemflags As WriteMediaItemFlags = WriteMediaItemFlags.None

        ' SilentMode is the only flag that can be set here; otherwise writing uses None.
        If silentMode Then writeitemflags = writeitemflags Or WriteMediaItemFlags.SilentMode


        ' The item is written with all its additional information before any file is copied, so a
        ' write failure leaves no files at the destination.
        If Not WriteItem(mi, MediaItemAdditionalInfoEnum.All, writeitemflags) Then

            LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, My.Resources.DatabaseResources.FailedToWriteToDestinationItemText, DirectoryEventStatusEnum.Failure)

            BRDebug.ExitMethod("Failed to write dest item")
            Return False

        End If


        If advert IsNot Nothing Then

            ' Each line's Reference is set to 0 before the lines are written for mi, which now
            ' carries the destination id.
            For Each advertLine As AdvertLine In advert.Lines
                advertLine.Reference = 0
            Next

            Await MyriadDatabase.AdvertsStorage.WriteAdvertLinesAsync(mi, advert.Lines, silentMode)

        End If

        '********************************************** Copy Media **********************************

        Dim _srcPath As String = GetMediaItemBasePath(sourceMediaId, LocationTypeEnum.Primary)

        If _srcPath > "" AndAlso Not _srcPath.EndsWith("\") Then

            _srcPath &= "\"

        End If

        ' A trailing backslash is added so the file name can be appended directly; an empty path
        ' is left as it is.
        Dim _destPath As String = GetMediaItemBasePath(destMediaId, LocationTypeEnum.Primary)

        If _destPath > "" AndAlso Not _destPath.EndsWith("\") Then

            _destPath &= "\"

        End If

        '20/8/2010
        If _ofiles IsNot Nothing AndAlso _ofiles.Count > 0 Then

            Dim _srcfilename As String = MyriadMedia.GetMediaItemFileTitle(sourceMediaId)
            Dim _destfilename As String = MyriadMedia.GetMediaItemFileTitle(destMediaId)

            'copy/overwrite the entire folder
            If Await Task.Run(Function()
                                  Try
                                      For Each srcFile In _ofiles
                                          ' The destination name is the destination title plus
                                          ' whatever follows the source title in the file name.
                                          ' For example, if the source title is 6 characters long
                                          ' and the file is that title followed by ".wav", the
                                          ' copy is named the destination title followed by
                                          ' ".wav". Existing files are overwritten.
                                          File.Copy(srcFile, _destPath & _destfilename & Path.GetFileName(srcFile).Substring(_srcfilename.Length), True)
                                      Next
                                      Return True
                                  Catch ex As Exception
                                      ' Any exception stops the loop, so files copied before it
                                      ' stay on disk while the method reports False.
                                      ReportError(String.Format("copying media item {0} to {1}", sourceMediaId, destMediaId), ex, silentMode, False)
                                      Return False
                                  End Try
                              End Function) Then

                ' For audio, the peak file header is updated at the new MediaLocation after the
                ' files are in place.
                If mi.ContentType = MyriadCore6.MediaContentTypesEnum.Audio Then
                    PeakFile.UpdatePeakFileHeader(mi.MediaLocation, "")
                End If

            Else

                ' After a failed file copy the destination record written above is deleted, and
                ' the progress action is marked as a failure.
                If actionitem IsNot Nothing Then

                    '23/8/2012
                    actionitem.Success = ProgressItem.SuccessEnum.Failure

                End If

                ' 3/8/2010
                'The copy failed. Delete the destination media item from the database because we havn't got any files for it
                Await DeleteItemAsync(destMediaId, Nothing, silentMode)

                BRDebug.ExitMethod("Failed to create destination file folder")
                Return False

            End If

        End If

        ' Reached when the copy succeeded, or when the source had no files to copy.
        LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Copied, sourceMediaId, destMediaId.ToString, "", DirectoryEventStatusEnum.Success)

        ' The event carries the source id, with the destination id in ParamValue and the written
        ' item in ParamObject.
        RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(sourceMediaId, MyriadMediaEventArgsBase.ActionFlags.ItemCopied) With {.ParamValue = destMediaId, .ParamObject = mi})

        If actionitem IsNot Nothing Then

            actionitem.Success = ProgressItem.SuccessEnum.Success

        End If

        BRDebug.ExitMethod("Success")
        Return True

    End Function

#End Region

    ''' <summary>
    ''' The enabled playout stations, with their attributes, that media items are scheduled for.
    ''' </summary>
    Private Function GetAllStationsWithAttributes() As List(Of StationInfo)
        ' A Nothing result from the read becomes an empty list, so the station loop in
        ' CopyItemAsync just runs zero times.
        Return If(MyriadDatabase.ReadStationInfos(StationInfo.StationTypeEnum.Playout, True, True), New List(Of StationInfo))
    End Function

End Class
