' Handles transport control for the smooth edit window: starting, pausing and resuming playback of
' the current media item, and jumping to its hook, intro or ending before playing. Commands take
' one of two paths. In Provider editor mode they drive the wrapped audio editor: it reads the
' editor's sample positions, calls Pause, Continue or Play under _AxEditorTransportLock, then
' updates TransportStatus and the buttons and queues a visual change. In any other mode they drive
' _Player according to its state status. PlayHook, PlayIntro and PlayEnding seek first, then call
' PlayPauseToggleAsync only while TransportStatus is not Playing.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Stream
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports LanviVia
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

#Region "Commands"

#End Region

#Region "Input/Output functions"

#End Region

#Region "Control Functions"

    ''' <summary>
    ''' Declared Async Sub, so callers cannot await it and control returns to them at its first
    ''' Await.
    ''' </summary>
    Private Async Sub PlayPauseToggleAsync()
        If _MediaItem Is Nothing Then Return


        If _OpenEditorMode = EditMediaTypeEnum.Provider Then

            Dim myEditor As AudioEditor2Position = _AxEditor.Editor.Position
            'Detect if any media selected. If not or too short, do nothing
            Dim bHasMediaSelection As Boolean = _HasMediaSelection
            ' Returns without acting if the span to play is under 10 seconds of samples, or if the
            ' cursor lies within the last 10 seconds of the file. The span is the visible range
            ' when nothing is selected and the selection otherwise. For example, a selection from
            ' 20 s to 28 s covers 8 s and is refused.
            If (Not bHasMediaSelection And myEditor.EndView - myEditor.StartView < myEditor.SecToSamples(10)) OrElse
            (bHasMediaSelection And myEditor.EndSelect - myEditor.StartSelect < myEditor.SecToSamples(10)) OrElse
            myEditor.CurrentPosition >= myEditor.TotalSamples - myEditor.SecToSamples(10) Then Return

            'Detect if currently paused or playing and start playback at cursor
            Select Case _AxEditor.Status
                Case MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Playing
                    Try
                        ' Transport calls share _AxEditorTransportLock, so they cannot overlap
                        ' with other code that takes the same lock.
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Pause()
                        End SyncLock
                        ' Set only after Pause returns; if it throws, the exception is discarded
                        ' and TransportStatus keeps its old value.
                        TransportStatus = MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Paused
                    Catch ex As Exception
                    End Try
                ' A paused editor resumes from where it stopped, without moving the cursor.
                Case MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Paused
                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Continue()
                        End SyncLock
                        TransportStatus = MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try
                ' Any other editor status moves the cursor first and then starts playback in the
                ' current _PlayMode.
                Case Else

                    If myEditor.CurrentPosition >= myEditor.TotalSamples Then
                        'If selection is at end of file start playback at beginning of file
                        myEditor.CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)
                    Else
                        ' Playback starts at the selection start rather than the current cursor.
                        myEditor.CurrentPosition = myEditor.StartSelect
                    End If

                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Play(_PlayMode)
                        End SyncLock
                        TransportStatus = MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try

            End Select
            myEditor = Nothing
            UpdateButtons()
            ' The visual update is queued through DispatchService and not awaited.
            DispatchService.InvokeAsync(AddressOf PlayPauseVisualChange)
        Else
            ' Cued or Paused plays, Playing pauses, and Empty cues the item first, but only for
            ' streams.
            With _Player
                Select Case .State.Status
                    Case MediaPlayerState.StatusEnum.Cued, MediaPlayerState.StatusEnum.Paused 'When paused change to playing
                        Await .PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                    Case MediaPlayerState.StatusEnum.Playing ' When playing change to paused
                        Await .PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                    Case MediaPlayerState.StatusEnum.Empty
                        ' Requires a ViewModel and a Stream content type; any other Empty case
                        ' does nothing.
                        If ViewModel IsNot Nothing AndAlso _MediaItem.ContentType = MediaItem.ContentTypeEnum.Stream Then
                            ' The player is given a deep copy rather than _MediaItem itself, and
                            ' PlayAsync runs only if cueing reports success.
                            Dim oItem As MediaItem = _MediaItem.DeepCopy()
                            Dim sStreamURL = ViewModel.StreamURL
                            If Await .CueItemAsync(oItem, Nothing) Then
                                Await .PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                            End If
                        End If
                End Select
            End With
        End If


    End Sub

    ''' <summary>
    ''' Same paths as PlayPauseToggleAsync, except it only starts or resumes playback and never
    ''' pauses.
    ''' </summary>
    Private Async Sub Play()
        If _OpenEditorMode = EditMediaTypeEnum.Provider Then

            Dim myEditor As AudioEditor2Position = _AxEditor.Editor.Position
            'Detect if any media selected. If not or too short, do nothing
            Dim bHasMediaSelection As Boolean = _HasMediaSelection
            If (Not bHasMediaSelection And myEditor.EndView - myEditor.StartView < myEditor.SecToSamples(10)) OrElse
            (bHasMediaSelection And myEditor.EndSelect - myEditor.StartSelect < myEditor.SecToSamples(10)) OrElse
            myEditor.CurrentPosition >= myEditor.TotalSamples - myEditor.SecToSamples(10) Then Return

            'Detect if currently paused or playing and start playback at cursor
            Select Case _AxEditor.Status
                ' Already playing: no action is taken, but the buttons and visual change still
                ' update below.
                Case MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Playing
                Case MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Paused
                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Continue()
                        End SyncLock
                        TransportStatus = MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try
                Case Else
                    If myEditor.CurrentPosition >= myEditor.TotalSamples Then
                        'If selection is at end of file start playback at beginning of file
                        myEditor.CurrentPosition = _AxEditor.GetSamplesFromTime(_MediaItem.MediaLength.Start)
                    Else
                        myEditor.CurrentPosition = myEditor.StartSelect
                    End If

                    Try
                        SyncLock _AxEditorTransportLock
                            _AxEditor.Play(_PlayMode)
                        End SyncLock
                        TransportStatus = MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing
                    Catch ex As Exception
                    End Try

            End Select
            myEditor = Nothing
            UpdateButtons()
            ' Queues PlayVisualChange, not the toggle's PlayPauseVisualChange.
            DispatchService.InvokeAsync(AddressOf PlayVisualChange)
        Else
            ' Only a Cued or Paused player is started; Empty and Playing are left as they are.
            With _Player
                Select Case .State.Status
                    Case MediaPlayerState.StatusEnum.Cued, MediaPlayerState.StatusEnum.Paused 'When paused change to playing
                        Await .PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                End Select
            End With
        End If

    End Sub
    ''' <summary>
    ''' The seek is awaited before the selection and play mode are set, so playback starts at the
    ''' hook selection.
    ''' </summary>
    Private Async Sub PlayHook()
        If _MediaItem Is Nothing Then Return
        Await SeekToPositionAsync(_MediaItem.Hook.Start)
        SetSelection(_MediaItem.Hook.Start, _MediaItem.Hook.Length)
        PlayMode = MyriadAXWrappers.PSQAudioEditorAx.PlayModeEnum.PLAYMODE_STARTATSELECTION
        ' Not awaited, because PlayPauseToggleAsync is an Async Sub.
        If TransportStatus <> MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()
    End Sub
    ''' <summary>
    ''' Follows the same steps as PlayHook, applied to the intro range.
    ''' </summary>
    Private Async Sub PlayIntro()
        If _MediaItem Is Nothing Then Return
        Await SeekToPositionAsync(_MediaItem.Intro.Start)
        SetSelection(_MediaItem.Intro.Start, _MediaItem.Intro.Length)
        PlayMode = MyriadAXWrappers.PSQAudioEditorAx.PlayModeEnum.PLAYMODE_STARTATSELECTION
        If TransportStatus <> MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()
    End Sub
    Private Async Sub PlayEnding()

        If _MediaItem Is Nothing Then Return
        With _MediaItem
            ' An extro starting within 0.1 s of the end backs off 15 s, otherwise 7.5 s. For
            ' example, with a 180 s item and the extro at 179.95 s, the seek goes to 164.95 s;
            ' with the extro at 170 s, it goes to 162.5 s.
            If .Extro.Start >= (.MediaLength.End - TimeSpan.FromSeconds(0.1)) Then
                Await SeekToPositionAsync(.Extro.Start - TimeSpan.FromSeconds(15.0))
            Else
                Await SeekToPositionAsync(.Extro.Start - TimeSpan.FromSeconds(7.5))
            End If
            ' Unlike the hook and intro, the ending sets no selection or play mode before
            ' toggling.
            If TransportStatus <> MyriadPlayoutCore6.UI.SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()
        End With

    End Sub

#End Region


End Class
