' Handles several editor-window interactions for the current media item: playing from a timing
' point picked in the timing editor, keeping intro cue points in step when a point is nudged,
' switching the item's content type, choosing a library item for a per-station entry, opening the
' full editor and rescanning the waveform. Both timing handlers follow the same sequence. They set
' precise play mode, seek to the start, middle or end point chosen by the control's TimingParam,
' then start playback if the transport is not already playing. Content-type changes are ignored
' while the item is missing, loading or busy, and every branch finishes by hiding the big
' content-type selector.
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6.BRDialogs
Imports GaldeLio.Common6.Functions
Imports GaldeLio.Common6.UI
Imports GaldeLio.Hardcore.Enums
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Enums
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.SmoothStream6.Enums
Imports GaldeLio.Smx6

Partial Public Class SmoothEditWindow
    Inherits Window

#Region "Timing Editor"

    ''' <summary>
    ''' Event when the timing editor selects the item start-end to play
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Async Sub MediaTimingEditorControl_PlayTimingEvent(sender As MediaTimingEditorControl, e As EventArgs)
        ' Does nothing when the transport reports no audio device, so this is the only state check
        ' before seeking.
        If sender IsNot Nothing AndAlso TransportStatus <> SmoothEditTransportStatusEnum.NoAudioDevice Then
            PlayMode = PSQAudioEditorAx.PlayModeEnum.precise
            With sender
                ' Any TimingParam other than End or Middle seeks to the Start point.
                Select Case sender.TimingParam
                    Case TimingParamEnum.End
                        With .MediaTiming.Timing
                            Await SeekToPositionAsync(.End)
                        End With
                    Case TimingParamEnum.Middle
                        With .MediaTiming.Timing
                            Await SeekToPositionAsync(.Middle)
                        End With
                    Case Else
                        With .MediaTiming.Timing
                            Await SeekToPositionAsync(.Start)
                        End With
                End Select
            End With

            ' Toggles only when not playing, so an already playing transport carries on from the
            ' new position. The toggle call is not awaited.
            If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()

        End If
    End Sub

    Private Async Sub MediaTimingEditorControl_NudgePlayTimingEvent(sender As MediaTimingEditorControl, e As MediaTimingEditorControl.NudgePlayTimingEventArgs)
        If sender IsNot Nothing Then

            ' For intro items, each intro point equal to the old value moves to the new value. For
            ' example, with Start and End both at 5s and a nudge from 5s to 6s, the End match sets
            ' both to 6s, and the later Start check then compares 6s with 5s and does not match.
            If e IsNot Nothing AndAlso sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.IntroItem Then
                ' We need to adjust the CUE too

                If MediaItem.Intro.End.Equals(e.OldValue) Then MediaItem.Intro.SetStartAndEnd(e.NewValue, e.NewValue)
                If MediaItem.Intro.Start.Equals(e.OldValue) Then MediaItem.Intro.Start = e.NewValue
                If MediaItem.Intro.Middle.Equals(e.OldValue) Then MediaItem.Intro.Middle = e.NewValue

                ' Runs once, after all three intro points have been updated.
                MediaItem.CheckTimings()

            End If

            ' Unlike the play event, this seeks only while already playing, so nudging a stopped
            ' transport does not start playback.
            If TransportStatus = SmoothEditTransportStatusEnum.Playing Then

                PlayMode = PSQAudioEditorAx.PlayModeEnum.precise
                With sender
                    Select Case sender.TimingParam
                        Case TimingParamEnum.End
                            With .MediaTiming.Timing
                                Await SeekToPositionAsync(.End)
                            End With
                        Case TimingParamEnum.Middle
                            With .MediaTiming.Timing
                                Await SeekToPositionAsync(.Middle)
                            End With
                        Case Else
                            With .MediaTiming.Timing
                                Await SeekToPositionAsync(.Start)
                            End With
                    End Select
                End With

                ' The status is read again after the awaited seek, so playback is restarted only
                ' if it stopped during the seek.
                If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()

            End If

        End If

    End Sub
#End Region


    Private Async Sub NewContentTypeAsync(newContentType As MediaContentTypesEnum?)
        If MediaItem Is Nothing OrElse IsLoading OrElse _EditorDoingAction OrElse _IsWorking Then Exit Sub

        ' A Nothing content type falls back to Audio_Intermediate.
        If Not newContentType.HasValue Then newContentType = MediaContentTypesEnum.Audio_Intermediate

        Select Case newContentType.Value

            Case MediaContentTypesEnum.Audio_Intermediate
                MediaItem.ContentType = newContentType
                ' An empty location is filled with the database filename for the primary audio
                ' format before the import command runs.
                If String.IsNullOrWhiteSpace(MediaItem.MediaLocation) Then
                    MediaItem.MediaLocation = MyriadDatabase.Media.GetItemFilename(MediaItem.MediaId, MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)
                End If
                ImportFileCommand.Execute()

            Case MediaContentTypesEnum.Audio_ExtendedStream
                'PlayoutMode 0x1000 is old resonance setting, stream points to audio
                If CInt(MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode) = &H1000 Then
                    ' This branch only ever sets the flag to True and never resets it.
                    UseLegacyCommandFormat = True
                End If
                MediaItem.ContentType = newContentType

            Case MediaContentTypesEnum.Audio_PlaylistRef
                ' Playlist/Playbill reference
                MediaItem.ContentType = newContentType
                PopulateRelatedFromPerStationList()


            Case MediaContentTypesEnum.Audio_Wav ' External file
                ' We want the view model to know something has happened
                MediaItem.ContentType = newContentType

                ' A window opened in record mode is redisplayed in edit mode before it is treated
                ' as an external file.
                If OpenEditorMode = EditMediaTypeEnum.RecordAudioFileMode Then
                    Await DisplayWaveformAsync(EditMediaTypeEnum.EditAudioFileMode)
                End If

                ' ChangeExtension with an empty string keeps the trailing dot, which is why the
                ' base filename gets a "." appended. A match means the location still points at
                ' the internal library file, so the external file setting is cleared.
                If String.Equals(Path.ChangeExtension(MediaItem.MediaLocation, ""),
                                 String.Concat(_MyriadDatabase.Media.GetMediaItemBaseFilename(MediaItem.MediaId, DataLocations.LocationTypeEnum.libraryLocation), ".")) Then
                    MediaItem.ContentType = newContentType
                    'Current filename that is internal
                    ViewModel.SetNewExternalAudioFile("", False)
                End If

                ' Opens the file browser only when the database setting asks for a prompt and no
                ' location is set yet.
                If MyriadDatabase.DatabaseSettings.Media.ExternalLinkedFilesLocation = ExternalLinkedFilesLocationEnum.PromptForFilename _
                    AndAlso String.IsNullOrWhiteSpace(ViewModel.MediaItem.MediaLocation) Then
                    ExternalAudioDetailsControl?.BrowseForFileCommand?.Execute()
                End If
                ' Set again after the browse, so the content type holds whatever the browser did.
                MediaItem.ContentType = newContentType

            Case Else
                MediaItem.ContentType = newContentType

        End Select
        ViewModel.ShowBigContentTypeSelector = False

    End Sub

    Private Async Sub SelectPerStationMediaItem(item As MediaItemViewModel)
        ' Any view model that is not per-station is ignored.
        If item Is Nothing OrElse Not (TypeOf item Is PerStationMediaItemViewModel) Then Exit Sub
        Dim perStationItem = CType(item, PerStationMediaItemViewModel)

        ' The station's attributes ID restricts the library search to that station.
        Dim stationId = MyriadDatabase.GetStationAttributesId(perStationItem.StationInfo.Model.StationId)

        Dim newItem = Await PlayoutCoreUIShared.BrowseForLibraryItemAsync(Me, MyriadDatabase, CurrentUser, Nothing, Nothing, Nothing,
                                                                          Nothing, New SearchMediaParams With {.StationId = stationId}, False)

        ' A Nothing result leaves the entry and the edited flag unchanged.
        If newItem IsNot Nothing Then
            item.MediaItem = newItem
            ViewModel.IsEdited = True
            UpdateRelatedItemsFromViewModel()
        End If

    End Sub

#Region "Open full BRDirectory editor"

    ''' <summary>
    ''' Returns False without showing anything when there is no media item or its content is not
    ''' fully editable audio. Otherwise it returns the result of ShowOpenFullEditorAsync, started
    ''' through the dispatcher and then awaited.
    ''' </summary>
    Public Async Function OpenFullEditorAsync(flags As DetailsFlagsEnum) As Task(Of Boolean)
        ___BRDebug.EnterMethod()
        If ViewModel.MediaItem Is Nothing Then
            ___BRDebug.ExitMethod("no media item")
            Return False
        End If
        If Not ViewModel.ContentTypeIsFullyEditableAudio Then
            ___BRDebug.ExitMethod("Content is not fully editable")
            Return False
        End If

        Dim result = Await Dispatcher.Invoke(Function() ShowOpenFullEditorAsync())
        ___BRDebug.ExitMethod()
        Return result

    End Function

#End Region

    Private Async Sub _ViewModel_ScanWaveFormNeeded(sender As SmoothEditViewModel, e As EventArgs) Handles _ViewModel.ScanWaveFormNeeded
        ' The rescan runs only when CanScanWaveform allows it.
        If CanScanWaveform() Then
            Await ScanWaveformAsync(False, True)
        End If

    End Sub
End Class
