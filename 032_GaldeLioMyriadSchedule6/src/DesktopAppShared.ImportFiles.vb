' Imports files into the media library and sends edit requests from view tiles to the matching
' editor. ImportFilesAsync handles the files in order. For each file it may warn about a duplicate
' external reference, reserves a media slot on the UI thread, imports a zip as a transport file or
' any other file as a media file, and releases the slot if the import did not succeed. A counter
' shared with the reservation lambda hands out free slots, starting at the start id, to files that
' have no id of their own. EditItemEventHandler tests the event args against three types and opens
' the media item editor or the packet editor.
Imports GaldeLio
Imports GaldeLio.Common6
Imports System.IO
Imports System.Windows

Partial Class DesktopAppShared

    ''' <summary>
    ''' Returns False only when the import cannot start: no files, no database, or a file needs a
    ''' slot from StartMediaId while that id is not valid. Once the loop runs, the function returns
    ''' True even if it stopped early or imports failed, and each file's outcome is left in its
    ''' Success and Skipped flags.
    ''' </summary>
    Friend Shared Async Function ImportFilesAsync(e As MyriadDatabaseCore6.IViewTileEditable.ImportFilesEventArgs, overwriteExisting As Boolean) As Task(Of Boolean)
        If e?.FilesToImport Is Nothing OrElse e.FilesToImport.Count = 0 Then Return False

        If My.Application.MyriadDatabase Is Nothing Then Return False

        If e.FilesToImport.Any(Function(f) f.MediaId = 0) And My.Application.MyriadDatabase.Media.IsMediaIdValid(e.StartMediaId) = False Then Return False

        Dim db = My.Application.MyriadDatabase
        Dim importProgress As ProgressItem = Nothing
        ' Next candidate slot. It is shared with the reservation lambda, which moves it past each
        ' slot it hands out.
        Dim currentMediaId = e.StartMediaId
        Dim i As Integer

        ' Gives the file at the index its reserved slot: its own id, else the next slot from
        ' currentMediaId (one that holds an item only when overwriting); False when it can't be reserved.
        Dim ItemImportIsSuccessAsync =
            Async Function(index As Integer, overwrite As Boolean) As Task(Of Boolean)
                Dim file = e.FilesToImport(index)
                If file.MediaId = 0 Then
                    ' When not overwriting, occupied slots are skipped. With currentMediaId at 100
                    ' and items at 100 and 101, the file gets 102 and the counter moves to 103.
                    ' The walk also stops at an invalid id and the file takes that id, so the
                    ' validity check after reservation ends the run.
                    Do While Not overwrite AndAlso db.Media.IsMediaIdValid(currentMediaId) AndAlso db.Media.ReadItem(currentMediaId, True) IsNot Nothing
                        currentMediaId += 1
                    Loop
                    file.MediaId = currentMediaId
                    currentMediaId += 1
                End If
                Dim title = Path.GetFileNameWithoutExtension(file.Filename)
                Return Await db.Media.ReserveItemAsync(file.MediaId, MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.ReservedForImport, title, title, "", Environment.MachineName)
            End Function

        For i = 0 To e.FilesToImport.Count - 1

            Dim item = e.FilesToImport(i)

            ' The duplicate check covers only non-zip files, and only when both settings ask for
            ' the external reference to be the file title and to be unique.
            If Path.GetExtension(item.Filename).ToLower <> ".zip" AndAlso CType(db, MyriadDatabaseCore6.MyriadDatabaseBase).DatabaseSettings.Media.ImportSetExtRefToFileTitle AndAlso CType(db, MyriadDatabaseCore6.MyriadDatabaseBase).DatabaseSettings.Media.ExternalReferencesMustBeUnique Then

                Dim extRef As String = Path.GetFileNameWithoutExtension(item.Filename)

                Dim existingMediaIds = Await db.Media.ReadMediaIdsByExternalReferenceAsync(extRef, item.MediaId, False)

                ' Any returned ids mean the file title is already used as another item's external
                ' reference.
                If existingMediaIds IsNot Nothing AndAlso existingMediaIds.Count > 0 Then

                    Dim message1 As String = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.MediaItemValueAlreadyAssignedExternalReferenceInfo1Text, String.Join(",", existingMediaIds), extRef)
                    Dim message2 As String = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.MediaItemValueAlreadyAssignedExternalReferenceInfo2Text, Path.GetFileName(item.Filename))
                    Dim message3 As String = MyriadPlayoutCore6.My.Resources.PlayoutStringResources.MediaItemValueAlreadyAssignedExternalReferenceInfo3Text

                    Dim message As String = $"{message1}{Environment.NewLine}{Environment.NewLine}{message2}{Environment.NewLine}{Environment.NewLine}{message3}"

                    ' Answering No, which is also the default, marks the file skipped. The file
                    ' still gets a slot reserved below, and that slot is released again after the
                    ' import step.
                    If HelperWpf.TopMostMessageBox.Show(message, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        item.Skipped = True
                    End If
                End If

            End If

            ' The lambda receives this fixed copy instead of reading the function-level counter i.
            Dim index As Integer = i

            ' Dispatcher.Invoke runs the async lambda on the UI thread and returns its Task, so
            ' the await waits for the reservation to finish. The slot choice and the change to the
            ' file's MediaId both happen on the UI thread.
            Dim success As Boolean = Await App.Current.Dispatcher.Invoke(
                Async Function()
                    Return Await ItemImportIsSuccessAsync(index, overwriteExisting)
                End Function)

            ' On this exit, i keeps this file's index and the cleanup loop starts from there,
            ' because this file's slot is not released in this pass. The id check applies only
            ' when a start id was given.
            If success = False Or (e.StartMediaId > 0 And db.Media.IsMediaIdValid(item.MediaId) = False) Then Exit For

            If item.Params IsNot Nothing Then
                With item
                    If .Params.Progress IsNot Nothing Then
                        .Params.Progress.MultiLineCaption = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ImportingIntoItemValueEllipsisText, .MediaId.ToInvariantString, Path.GetFileNameWithoutExtension(.Filename))
                    End If
                End With
            End If

            If item.Skipped = False Then

                ' Zip files go through the transport import and all other files through the media
                ' import. Only the media import can offer to delete the source file.
                Select Case Path.GetExtension(item.Filename).ToLower
                    Case ".zip"
                        Dim importResult = Await db.Media.ImportTransportFileAsync(item.MediaId, item.Filename, item.Params, False)

                        If importResult.Success Then

                            item.Success = True

                            If My.Application.CurrentUser IsNot Nothing Then
                                My.Application.CurrentUser.Preferences.MediaItems.MostRecentNewMediaItemId = item.MediaId
                            End If

                        End If

                    Case Else

                        Dim importResult = Await db.Media.ImportMediaFileAsync(item.MediaId, item.Filename, item.Params, False)

                        If importResult.Success Then

                            item.Success = True

                            If My.Application.CurrentUser IsNot Nothing Then
                                My.Application.CurrentUser.Preferences.MediaItems.MostRecentNewMediaItemId = item.MediaId

                                If My.Application.CurrentUser.Preferences.MediaItems.PromptDeleteAfterImport Then
                                    If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ValueHasSuccessfullyImportedDeleteOriginalFilePromptText, Path.GetFileName(item.Filename), item.MediaId, Environment.NewLine), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                                        Try
                                            ' A failed delete is reported, but the import still
                                            ' counts as successful.
                                            GeneralEx.DFSDelete(item.Filename)
                                        Catch ex As Exception
                                            ReportError(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DeletingTheFileText, ex, False)
                                        End Try
                                    End If
                                End If

                            End If

                        End If

                End Select

            End If

            ' Failed and skipped items give their reserved slot back.
            If item.Success = False AndAlso item.MediaId > 0 Then
                Await db.Media.ReleaseReservedItemAsync(item.MediaId, False)
            End If

            ' Skipped items report success, so declining the duplicate warning does not show as an
            ' error.
            If item.Skipped AndAlso item?.Params?.Progress IsNot Nothing Then
                item.Params.Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
            End If

            ' Awaiting an empty dispatcher operation returns only after the UI thread has reached
            ' it, so UI work queued earlier gets a turn between files.
            Await App.Current.Dispatcher.InvokeAsync(
                Sub()
                End Sub)

        Next

        ' The loop reuses i. After a full run i equals Count and this loop does nothing. After an
        ' early exit it starts at the file that failed and releases the slot of that file and of
        ' each later file that already has an id. Zero-id files after that point were never given
        ' one.
        For i = i To e.FilesToImport.Count - 1

            With e.FilesToImport(i)

                If .MediaId > 0 Then
                    Await db.Media.ReleaseReservedItemAsync(.MediaId, False)
                End If

                If .Params IsNot Nothing AndAlso .Params.Progress IsNot Nothing Then
                    Await App.Current.Dispatcher.InvokeAsync(
                        Sub()
                        End Sub)
                End If

            End With

        Next

        If importProgress IsNot Nothing Then
            Await App.Current.Dispatcher.InvokeAsync(
                Sub()
                End Sub)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Picks the editor from the runtime type of the args. The three tests are separate Ifs, so
    ''' args that match more than one type would open each matching editor.
    ''' </summary>
    Friend Shared Async Sub EditItemEventHandler(sender As MyriadDatabaseCore6.IViewTileEditable, e As MyriadDatabaseCore6.IViewTileEditable.EditItemEventArgs)

        Dim stationId As Integer?

        ' Only a station tile supplies a station id. Otherwise stationId stays Nothing and the
        ' media editor gets no station.
        If TypeOf sender Is MyriadDatabaseCore6.IViewTileStation Then
            stationId = CType(sender, MyriadDatabaseCore6.IViewTileStation).StationId
        End If

        If TypeOf e Is MyriadPlayoutCore6.UI.MediaGridView.EditMediaItemEventArgs Then
            Dim editArgs = CType(e, MyriadPlayoutCore6.UI.MediaGridView.EditMediaItemEventArgs)

            If e.Item IsNot Nothing Then
                Dim viewModel = CType(e.Item, MyriadDatabaseCore6.MediaItemViewModel)
                If viewModel.MediaItem IsNot Nothing Then
                    Await EditMediaItemAsync(Nothing, viewModel.MediaItem.MediaId, Nothing, editArgs.EditType, stationId)
                End If
            End If
        End If

        If TypeOf e Is MyriadDatabaseCore6.IViewTileEditable.EditMediaIdEventArgs Then
            Dim args As MyriadDatabaseCore6.IViewTileEditable.EditMediaIdEventArgs = CType(e, MyriadDatabaseCore6.IViewTileEditable.EditMediaIdEventArgs)
            ' Media ids of 0 or less are ignored, and so are packet references of 0 or less below.
            If args.MediaId > 0 Then
                Await EditMediaItemAsync(Nothing, args.MediaId, args.RelatedIds, args.EditType, stationId)
            End If
        End If

        If TypeOf e Is MyriadDatabaseCore6.IViewTileEditable.EditMediaPacketEventArgs Then
            Dim args As MyriadDatabaseCore6.IViewTileEditable.EditMediaPacketEventArgs = CType(e, MyriadDatabaseCore6.IViewTileEditable.EditMediaPacketEventArgs)
            If args.PacketReference > 0 Then
                Dim parentWindow As Window = Nothing
                If sender IsNot Nothing Then parentWindow = Window.GetWindow(sender)
                ' When the tile gives no station, the packet editor gets the first active station
                ' id, clamped so that a negative value becomes 0.
                Await MyriadPlayoutCore6.UI.PlayoutCoreUIShared.EditMediaPacketAsync(parentWindow, My.Application.MyriadDatabase, If(stationId, Math.Max(0, My.Application.GetFirstActiveStationId)), My.Application.CurrentUser, args.PacketReference, Nothing, My.Application)
            End If
        End If

    End Sub

End Class
