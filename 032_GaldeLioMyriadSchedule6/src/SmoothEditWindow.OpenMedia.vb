' Loads a media item into the smooth-edit window and handles shuttle jogging over its audio.
' OpenMediaAsync checks the id, reads the whole item, attaches per-station advert lines for
' adverts, and compares the stored length with the audio file on disk. If the lengths differ it
' rewrites the item, and then it shows the details. IsLoading stays true during loading and is set
' back to false before each Return. DoShuttleChanged seeks by the shuttle amount and resumes
' playback, and a semaphore drops jog events that overlap. The two save routines are
' fire-and-forget wrappers over SaveMediaItemAsync.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region "IJogable Interface"

    Public Async Sub DoShuttleChanged(shuttleAmount As Integer) Implements IJogable.DoShuttleChanged
        ' Wait(0) does not block, so a shuttle event that arrives while a previous seek holds the
        ' semaphore is ignored rather than queued; shuttling is also ignored during playback.
        If TransportStatus <> SmoothEditTransportStatusEnum.Playing AndAlso _DoingJogShuffleSemaphore.Wait(0) Then
            Try
                Try
                    Select Case shuttleAmount
                        Case Is = 0
                            ' Exit Sub inside the Try still runs the Finally, so the semaphore is
                            ' released even on a zero amount.
                            Exit Sub

                        Case Is < 0
                            ' The amount is taken as whole seconds, so a shuttle of -3 seeks back
                            ' three seconds and +2 seeks forward two.
                            Await SeekBackwardAsync(TimeSpan.FromSeconds(Math.Abs(shuttleAmount)))

                        Case Else
                            Await SeekForwardAsync(TimeSpan.FromSeconds(shuttleAmount))

                    End Select

                    ' Any exception from the seek or from Play is caught and discarded, and the
                    ' Finally still releases the semaphore.
                    Play()
                Catch ex As Exception
                End Try
            Finally
                _DoingJogShuffleSemaphore.Release()
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns False when the id is invalid or the item cannot be read. Otherwise it returns True
    ''' after the details are displayed.
    ''' </summary>
    Public Async Function OpenMediaAsync(editMediaId As Integer, mediaItemsIdList As List(Of Integer), openAudio As EditMediaTypeEnum, showBeforeWaveDisplay As Boolean) As Task(Of Boolean)

        ___BRDebug.EnterMethod()

        IsLoading = True

        'Clear details below
        Await ClearDetailsAsync(DetailsFlagsEnum.NoPrompt Or IIf(openAudio <> EditMediaTypeEnum.CoverEditor, DetailsFlagsEnum.CoverEditor, 0))

        UpdateCaption()

        If Not _MyriadDatabase.Media.IsMediaIdValid(editMediaId) Then
            IsLoading = False
            ___BRDebug.ExitMethod("Invalid media Id")
            Return False
        End If

        Using Wc As New WaitCursor()

            Dim isNewItem As Boolean

            Dim loadedItem = _MyriadDatabase.Media.ReadEntireItem(editMediaId, False)

            If (loadedItem Is Nothing) Then
                IsLoading = False
                ___BRDebug.ExitMethod("Failed to read a media Item")
                Return False
            End If

            loadedItem.IngestCategoryName = Nothing

            If loadedItem.ItemType = MediaItemTypes.Advert Then
                Dim adverts = Await _MyriadDatabase.AdvertsStorage.ReadAllAdvertLinesAsync(loadedItem.MediaId, Nothing, False)

                For Each mipsd In ViewModel.MediaItemPerStationDetails

                    ' The lambda below captures ci when filtering adverts by station.
                    Dim ci = mipsd

                    ' Each station gets its own collection holding only the advert lines whose
                    ' StationId matches it.
                    Dim advertsNew As New ObjectModel.ObservableCollection(Of GaldeLio.MyriadDatabaseCore6.Adverts.AdvertLine)(adverts.Where(Function(d) d.StationId = ci.StationId))
                    ci.AdvertLines = advertsNew
                Next

            End If


            Me.MediaItem = loadedItem
            Me.MediaItemIdsList = mediaItemsIdList

            Dim item = _MediaItem

            'Read audio info
            If item.MediaLocation > "" Then
                GeneralEx.SetTemporaryFileAttribute(item.MediaLocation)
            End If

            item.CreateMarkersFromTiming()

            ' A negative TotalLength marks an item that has no audio file yet. The item is set up
            ' as a new wave file, takes its type and colours from its media range, gets the
            ' primary format and a filename, and is flagged as new.
            If item.TotalLength < TimeSpan.Zero Then
                item.ContentType = MediaContentTypesEnum.WaveFile

                If item.Guid.Equals(Guid.Empty) Then
                    item.Guid = Guid.NewGuid
                End If

                'This item doesn't have any file reference. It's a carbon copy of an audio item
                'It's all ready for Editing
                'Find the real item
                Dim mr = _MyriadDatabase.Media.ReadMediaRangeForId(item.MediaId)

                'Copy the colors n' signs
                If mr IsNot Nothing Then
                    item.ItemType = mr.ItemType
                    item.IsSweeper = mr.IsSweeper

                    If mr.Settings.BackColor IsNot Nothing Then
                        item.BackColor = mr.Settings.BackColor.Value
                    End If

                    If mr.Settings.TextColor IsNot Nothing Then
                        item.TextColor = mr.Settings.TextColor.Value
                    End If

                End If

                item.AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy

                'Give it a filename
                item.MediaLocation = _MyriadDatabase.Media.GetItemFilename(editMediaId, item.AudioFormat.FormatType)

                'Can't have -1 as length
                item.TotalLength = TimeSpan.Zero

                'Force Editing after opening in case we're editing a voice track or cover
                If openAudio = EditMediaTypeEnum.DefaultFromConfig Then
                    openAudio = EditMediaTypeEnum.Primary
                End If

                isNewItem = True

            End If

            If item.AudioFormat Is Nothing Then
                item.AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
            End If

            'Length
            Dim oldTotalLength = item.TotalLength

            ' Only wave files have their length re-read from disk; a failed read becomes -1 s, so
            ' the Else branch below handles it.
            Select Case item.ContentType
                Case MediaContentTypesEnum.WaveFile
                    Dim ans = MultimediaMethods.ReadAudioFileLength(item.MediaLocation)
                    item.TotalLength = If(ans IsNot Nothing, ans.Result, TimeSpan.FromSeconds(-1))

            End Select


            ' A stored length of zero plus an unreadable file is treated as an empty new file
            ' rather than an error.
            If oldTotalLength = TimeSpan.Zero And item.TotalLength < TimeSpan.Zero Then
                'We've probably been killed before writing the file
                item.TotalLength = TimeSpan.Zero
            End If

            If oldTotalLength >= TimeSpan.Zero And item.TotalLength >= TimeSpan.Zero Then

                'Do we have a result?
                If Not IsTimeNear(oldTotalLength, item.TotalLength, 0.05) Then
                    ___BRDebug.Append("Updating Cart header due to length mismatch", DebugMode.WriteToDebugFileOnly, DebugIndent.None)

                    'Should we be expanding or restricting the end?
                    If (item.MediaLength.End >= oldTotalLength - TimeSpan.FromSeconds(0.05)) Or item.MediaLength.End.TotalSeconds <= 0.05 Then
                        item.MediaLength.End = item.TotalLength
                    End If

                    'Should we be moving or restricting the Extro?
                    If (item.Extro.Start >= oldTotalLength - TimeSpan.FromSeconds(0.05)) Or item.Extro.Start.TotalSeconds <= 0.05 Then
                        ' The extro collapses to a zero-length point at the new end.
                        item.Extro.SetStartAndEnd(item.MediaLength.End, item.MediaLength.End)
                    End If

                    If item.ItemTitle = "" Then
                        item.ItemTitle = NEW_MEDIA_STRING
                    End If

                    Dim flags = MyriadMedia.WriteMediaItemFlags.DoNotUpdateCartStore Or MyriadMedia.WriteMediaItemFlags.AllowLongText
                    _MyriadDatabase.Media.WriteItem(_MediaItem, MediaItemAdditionalInfoEnum.None, flags)
                End If

            Else
                'NO Audio file or couldn't read it...
                item.MediaLength.SetStartAndEnd(TimeSpan.Zero, item.TotalLength)
                ' With no readable audio, all loops are removed and the hook is reset to zero.
                item.Loops.Clear()
                item.Hook.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)

            End If

            ' Showing the window before the waveform loads lets the user start typing a title
            ' straight away.
            If showBeforeWaveDisplay Then
                Show()

                ItemTitleTextBox.Focus()
            End If

            'Allow row to appear first. Otherwise we get a dirty rectangle in the waveform whilst it loads
            Await Dispatcher.InvokeAsync(
                Sub()
                End Sub)

            ' openAudio may have been switched from DefaultFromConfig to Primary above, which
            ' makes a new item open for editing.
            Await DisplayDetailsAsync(openAudio)

            item = Nothing

            'Completed every Task Load
            HideProgressBar()

            ' Yields to the dispatcher again before the new-item flag is set on the view model.
            Await Dispatcher.InvokeAsync(
                Sub()
                End Sub)

            ViewModel.IsNewItem = isNewItem

        End Using

        IsLoading = False

        ___BRDebug.ExitMethod()

        Return True

    End Function


#Region "Functions"


    ''' <summary>
    ''' As an Async Sub this is not awaited by callers; the window closes only when the save reports
    ''' success.
    ''' </summary>
    Private Async Sub SaveAndCloseAsync()
        If Await SaveMediaItemAsync() Then
            Await CloseMeAsync(False)
        End If
    End Sub

    Private Async Sub SaveMediaItem()
        Await SaveMediaItemAsync()
    End Sub


#End Region

End Class
