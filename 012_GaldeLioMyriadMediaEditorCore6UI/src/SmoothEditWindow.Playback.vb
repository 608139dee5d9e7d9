' Runs play, pause and the preview buttons of the edit window through one of two back ends: the
' ActiveX audio editor when the window is in AxEditor mode, otherwise the async media-engine
' player. PlayPauseToggleAsync and Play share the same minimum-length guard and start-position
' logic for the editor, but only the toggle can pause or cue a stream. PlayHook, PlayIntro and
' PlayEnding seek first and then start playback through the toggle only when TransportStatus is
' not Playing, so an item that is already playing carries on from the new position. Editor
' transport calls are serialized on _AxEditorTransportLock.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.JogShuttle
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Smx6
Imports GongSolutions.Wpf.DragDrop
Imports LanviVia
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data
Imports GaldeLio.Localisation
Imports System.Windows.Threading
Imports System.Windows


Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Pauses when playing and resumes or starts otherwise, choosing the path by which back end the
    ''' window opened.
    ''' </summary>
    Private Async Sub PlayPauseToggleAsync()
        If _MediaItem Is Nothing Then Return

        ' The guard compares sample counts. With ten seconds as the threshold, a five-second
        ' selection, or a cursor within the final ten seconds of the item, returns without any
        ' transport change.
        If _OpenEditorMode = EditMediaTypeEnum.AxEditor Then
            Dim CP As PSQAudioEditorStatus = Nothing
            Dim Pos = _AxEditor.Editor.Position
            Dim hasSel As Boolean = _HasMediaSelection

            ' do nothing if the view or selection is shorter than 10s or we are within the last 10s of the item
            If (Not hasSel And Pos.EndView - Pos.StartView < Pos.SecToSamples(10)) OrElse
                (hasSel And Pos.EndSelect - Pos.StartSelect < Pos.SecToSamples(10)) OrElse
                    Pos.CurrentPosition >= Pos.TotalSamples - Pos.SecToSamples(10) Then Return

            CP = _AxEditor.Status
            Select Case CP
                ' Exceptions from the editor are caught and ignored, so TransportStatus is only
                ' updated when the transport call returns normally.
                Case PSQAudioEditorStatus.psEDITOR_IS_PLAY : Try : SyncLock _AxEditorTransportLock : _AxEditor.Pause() : End SyncLock : TransportStatus = SmoothEditTransportStatusEnum.Stopped : Catch ex As Exception : End Try
                Case PSQAudioEditorStatus.psEDITOR_IS_PAUSE : Try : SyncLock _AxEditorTransportLock : _AxEditor.Continue() : End SyncLock : TransportStatus = SmoothEditTransportStatusEnum.Playing : Catch ex As Exception : End Try
                ' Anything other than playing or paused is treated as stopped and starts fresh.
                Case Else
                    If Pos.CurrentPosition >= Pos.TotalSamples Then
                        Pos.CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)
                    Else
                        ' A fresh start begins at the start of the selection, so with psFromTo
                        ' play mode only the selected range plays.
                        Pos.CurrentPosition = Pos.StartSelect
                    End If

                    Try : SyncLock _AxEditorTransportLock : _AxEditor.Play(_PlayMode) : End SyncLock : TransportStatus = SmoothEditTransportStatusEnum.Playing : Catch ex As Exception : End Try
            End Select
            Pos = Nothing
            UpdateButtons()
            ' The window refresh is queued on the dispatcher rather than run inline, while the
            ' buttons are updated immediately.
            DispatchService.InvokeAsync(Sub() UpdateWindow())
        Else
            With _Player
                ' Cued and Paused both resume, Playing pauses, and None can only start an audio
                ' stream.
                Select Case .State.Status
                    Case MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Cued,
                         MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Paused
                        Await .PlayAsync(MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                    Case MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.None
                        ' Any other content type in the None state leaves the player untouched.
                        If ViewModel IsNot Nothing AndAlso _MediaItem.ContentType = MediaContentTypesEnum.AudioStream Then
                            Dim v = _MediaItem.DeepCopy
                            Dim sp = ViewModel.StreamURL
                            ' PlayAsync runs only when CueItemAsync reports success.
                            If Await .CueItemAsync(v, Nothing) Then Await .PlayAsync(MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                        End If
                    Case MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Playing
                        Await .PauseAsync(MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Unlike the toggle, this only ever starts or resumes, and a playing item is left alone.
    ''' </summary>
    Private Async Sub Play() 'Play button
        If _OpenEditorMode = EditMediaTypeEnum.AxEditor Then
            Dim Pos = _AxEditor.Editor.Position
            Dim HasSelection As Boolean = _HasMediaSelection
            If (Not HasSelection And Pos.EndView - Pos.StartView < Pos.SecToSamples(10)) OrElse
                (HasSelection And Pos.EndSelect - Pos.StartSelect < Pos.SecToSamples(10)) OrElse
                    Pos.CurrentPosition >= Pos.TotalSamples - Pos.SecToSamples(10) Then Return

            Dim st As PSQAudioEditorStatus = Nothing
            st = _AxEditor.Status

            ' Paused resumes from the current position, while any other non-playing status
            ' repositions before calling Play.
            If st <> PSQAudioEditorStatus.psEDITOR_IS_PLAY Then
                If st = PSQAudioEditorStatus.psEDITOR_IS_PAUSE Then
                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Continue()
                        End SyncLock
                        TransportStatus = SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try
                Else
                    If Pos.CurrentPosition >= Pos.TotalSamples Then
                        Pos.CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)
                    Else
                        Pos.CurrentPosition = Pos.StartSelect
                    End If
                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Play(_PlayMode)
                        End SyncLock
                        TransportStatus = SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try
                End If
            End If

            Pos = Nothing
            UpdateButtons()
            DispatchService.InvokeAsync(Sub() UpdateWindow())
        Else
            With _Player
                Select Case .State.Status
                    ' No action is taken for None, so unlike the toggle this button cannot cue a
                    ' stream.
                    Case MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.None,
                         MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Playing
                        ' none of these
                    Case MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Cued, MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Paused
                        Await .PlayAsync(MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Seeks to the hook, selects exactly its length and switches to from-to mode, so playback
    ''' stops at the end of the hook.
    ''' </summary>
    Private Async Sub PlayHook() 'Play hook button
        If _MediaItem Is Nothing Then Return
        Await SeekToPositionAsync(_MediaItem.Hook.Start)
        SetSelection(_MediaItem.Hook.Start, _MediaItem.Hook.Length)
        PlayMode = PlayModeEnum.psFromTo
        ' start the player if it isn't playing
        If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then
            ' PlayPauseToggleAsync is an Async Sub, so it is not awaited, and this method returns
            ' before playback has actually started.
            PlayPauseToggleAsync()
        End If
    End Sub

    ''' <summary>
    ''' Works like PlayHook, but uses the intro range for the seek and the selection.
    ''' </summary>
    Private Async Sub PlayIntro() 'play intro button
        If _MediaItem Is Nothing Then Return
        Await SeekToPositionAsync(_MediaItem.Intro.Start)
        SetSelection(_MediaItem.Intro.Start, _MediaItem.Intro.Length)
        PlayMode = PlayModeEnum.psFromTo
        ' start the player if it isn't playing
        If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then
            PlayPauseToggleAsync()
        End If
    End Sub

    ''' <summary>
    ''' Seeks to a point ahead of the extro mark without changing the selection or play mode, so the
    ''' previous PlayMode still applies.
    ''' </summary>
    Private Async Sub PlayEnding() 'play ending button
        If _MediaItem Is Nothing Then Return
        With _MediaItem
            ' An extro at or within 0.1 s of the end counts as unset. For example, with the media
            ' ending at 3:00.05 and the extro at 3:00, playback starts at 2:45. With the extro at
            ' 2:00, it starts at 1:52.5.
            If .Extro.Start >= .MediaLength.End - TimeSpan.FromSeconds(0.1) Then
                ' play the last 15 seconds of audio.
                Await SeekToPositionAsync(.Extro.Start - TimeSpan.FromSeconds(15))
            Else
                ' start 7.5 seconds before the mark
                Await SeekToPositionAsync(.Extro.Start - TimeSpan.FromSeconds(7.5))
            End If
            ' start the player if it isn't playing
            If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then
                PlayPauseToggleAsync()
            End If
        End With
    End Sub

End Class
