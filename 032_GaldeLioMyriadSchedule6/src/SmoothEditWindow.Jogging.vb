' Implements jogging and recording for the smooth edit window, sending each transport action to
' the embedded audio editor control in SmoothEdit mode or to the media player otherwise. Seeks
' turn a time step into editor samples or player time and bound the result to the media. Editor
' playback is restarted after a seek only if it was playing before the move. Recording toggles
' between starting and stopping by editor status, first switching to the full editor and writing a
' placeholder database record for items with no title or length. Extro detection scans the saved
' audio file, so pending edits must be saved first.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DispatchService
Imports GaldeLio.Common6.My
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Imports LanviVia
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
  Inherits Window
  Implements IJogable


#Region "IJogable"

  ''' <summary>
  ''' Steps of zero or less are ignored. In SmoothEdit mode the editor position moves in samples;
  ''' otherwise the player seeks in time, e.g. 4s played plus a 5s step on a 6s item is bounded to
  ''' the 6s end.
  ''' </summary>
  Async Function SeekForwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekForwardAsync
    If seekAmount <= TimeSpan.Zero Then Return
    Select Case _OpenEditorMode
      Case EditMediaTypeEnum.SmoothEdit

#Disable Warning BC42016 ' Conversion from 'Long' to 'Integer' may overflow.
        With _AxEditor.Editor
          ' Captured before the position changes, so play is reissued afterwards only when it was
          ' already playing; a paused editor stays paused.
          Dim startsInPlay = (.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Playing)
          Select Case .Status
            ' Acts on statuses at or below Playing, plus Paused; any other status leaves the
            ' position untouched.
            Case Is <= PSQAudioEditorAx.PSQAudioEditorStatus.Playing, PSQAudioEditorAx.PSQAudioEditorStatus.Paused
              ' Clears the selection so the move is a plain cursor jump rather than a selection
              ' change.
              .Position.Selected = False
              ToRange(.Position.CurrentPosition + _AxEditor.GetSamplesFromTime(seekAmount), 0, .Position.TotalSamples)
              .Position.CurrentPosition = ToRange(.Position.CurrentPosition + _AxEditor.GetSamplesFromTime(seekAmount), 0, .Position.TotalSamples)
              If startsInPlay Then
                SyncLock _AxEditorTransportLock
                  _AxEditor.Play()
                End SyncLock
                UpdateButtons()
              End If
          End Select
        End With
#Enable Warning BC42016 ' Conversion from 'Long' to 'Integer' may overflow.

      Case Else
        ' An idle player has nothing loaded to seek, so the step is dropped.
        If _Player.State.Status = MediaPlayerState.StatusEnum.Idle Then Return

        Dim player = _Player
        Await player.SeekActualPositionAsync(ToRange(player.State.PlayedTimeActual + seekAmount, TimeSpan.Zero, player.State.MediaItem.MediaLength.End), MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)

    End Select
  End Function

  ''' <summary>
  ''' Picks the step from modifier keys: 1s by default, 5s with Shift, 0.25s with Ctrl. Ctrl is
  ''' tested last, so holding both Shift and Ctrl gives 0.25s.
  ''' </summary>
  Async Sub SeekBackward() Implements IJogable.SeekBackward
    Dim ch As TimeSpan = TimeSpan.FromSeconds(1)
    If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then
      ch = TimeSpan.FromSeconds(5)
    End If
    If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then
      ch = TimeSpan.FromSeconds(0.25)
    End If
    Await SeekBackwardAsync(ch)
  End Sub

  ''' <summary>
  ''' Mirrors SeekForwardAsync with the step subtracted; the lower bound keeps a 5s step back from
  ''' 3s at zero rather than -2s.
  ''' </summary>
  Async Function SeekBackwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekBackwardAsync
    If seekAmount <= TimeSpan.Zero Then Return

    Select Case _OpenEditorMode
      Case EditMediaTypeEnum.SmoothEdit

#Disable Warning BC42016 ' Conversion from 'Long' to 'Integer' may overflow.
        With _AxEditor
          Dim startsInPlay = (.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Playing)
          Select Case .Status
            Case Is <= PSQAudioEditorAx.PSQAudioEditorStatus.Playing, PSQAudioEditorAx.PSQAudioEditorStatus.Paused
              With .Editor.Position
                .Selected = False
                .CurrentPosition = ToRange(.CurrentPosition - _AxEditor.GetSamplesFromTime(seekAmount), 0, .TotalSamples)
              End With
              If startsInPlay Then
                SyncLock _AxEditorTransportLock
                  _AxEditor.Play()
                End SyncLock
                UpdateButtons()
              End If
          End Select

        End With
#Enable Warning BC42016 ' Conversion from 'Long' to 'Integer' may overflow.

      Case Else
        If _Player.State.Status = MediaPlayerState.StatusEnum.Idle Then Return
        Dim player = _Player
        Await player.SeekActualPositionAsync(ToRange(player.State.PlayedTimeActual - seekAmount, TimeSpan.Zero, player.State.MediaItem.MediaLength.End), MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)

    End Select
  End Function

  ''' <summary>
  ''' Async Sub wrapper so the interface's fire-and-forget call can run the awaitable recording
  ''' toggle.
  ''' </summary>
  Private Async Sub RecordAction() Implements IJogable.RecordAction
    Await RecordActionAsync()
  End Sub

  Private Async Function RecordActionAsync() As Task
    ' Recording needs the audio editor, so other modes first open the full editor without
    ' prompting; if that fails nothing is recorded.
    If _OpenEditorMode <> EditMediaTypeEnum.SmoothEdit Then
      If Not Await OpenFullEditorAsync(DetailsFlagsEnum.NoPrompt) Then
        Exit Function
      End If
    End If
    With _MediaItem
      ' A negative length or empty title marks an item with no saved content yet; its stored
      ' record is reset to an empty red placeholder so the database holds an entry before any
      ' audio exists.
      If .TotalLength < TimeSpan.Zero Or .ItemTitle = "" Then
        Dim storedItem = _MyriadDatabase.Media.ReadItem(.MediaId, False)
        With storedItem
          .ContentType = MediaContentTypesEnum.None
          .MediaLocation = _MediaItem.MediaLocation
          .TotalLength = TimeSpan.Zero
          .MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
          .BackColor = Colors.Red
          .TextColor = Colors.White
          .ItemTitle = NEW_MEDIA_STRING
          _MediaItem.ItemTitle = .ItemTitle
          ' Failures while setting the artist are swallowed so the placeholder is still written.
          Try
            If .Artists.Count <= 0 Then .AddArtist(0, "")
            .Artists(0).ArtistName = My.Application.CurrentUser.Name
            _MediaItem.Artists = .Artists
          Catch ex As Exception
          End Try
        End With
        ' EditInPlace with NoDirectoryEventRaised updates the existing record without announcing a
        ' directory change.
        Dim flags = MyriadMedia.WriteMediaItemFlags.EditInPlace Or MyriadMedia.WriteMediaItemFlags.NoDirectoryEventRaised
        _MyriadDatabase.Media.WriteItem(storedItem, MediaItemAdditionalInfoEnum.None, flags)
      End If
    End With
    ' Stopped starts a recording and Recording_Mayflower ends it; other statuses skip both and
    ' reach only the final check.
    Select Case _AxEditor.Status
      Case PSQAudioEditorAx.PSQAudioEditorStatus.Stopped

        'Start recording the editor
        _MediaItem.ContentExists = ContentExistsEnum.NotYetChecked

        Dim recordingThresholdDB As Short = 0
        If recordingThresholdDB > 0 Then
          'Add accu effect to editor when started recording
          _AxEditor.Editor.Recorder.AccuEnabled = True
          _AxEditor.Editor.Recorder.AccuAttackTime = 10
          _AxEditor.Editor.Recorder.AccuAttackLevel = CInt(ToRange(MultimediaApi.ConvertPercentageToDecibels(recordingThresholdDB), -92.0, 0.0))
          _AxEditor.Editor.Recorder.AccuReleaseLevel = -92
          _AxEditor.Editor.Recorder.AccuReleaseTime = 24 * 60 * 60 * 1000
        Else
          _AxEditor.Editor.Recorder.AccuEnabled = False
        End If

        'Start recording
        Try
          _AxEditor.Editor.Record(2)
          ' Gives untitled items a fallback title once recording has begun.
          If String.IsNullOrWhiteSpace(_MediaItem.ItemTitle) Then _MediaItem.ItemTitle = "New item"
          TransportStatus = SmoothEditTransportStatusEnum.Recording
          SetAudioEdited()
          UpdateButtons()
        Catch ex As Exception
          ' A failure to start is reported and leaves the transport status and buttons unchanged.
          _BRDebug.ReportError("starting recording because of a problem with your soundcard or the configuration of the software", ex, False)
        End Try

      Case PSQAudioEditorAx.PSQAudioEditorStatus.Recording_Mayflower
        'Stop recording the editor
        Try
          ' Stop errors are ignored; the status, times and buttons are refreshed regardless.
          _AxEditor.Stop()
        Catch ex As Exception
        End Try
        TransportStatus = SmoothEditTransportStatusEnum.Stopped
        CheckAndUpdateTimes(True)
        UpdateButtons()
    End Select
    ' Runs after either branch, and also for any other editor status.
    Invoke(AddressOf CheckMusicSafe)
  End Function

  Private Async Sub FindExtroAsync()
    ' The extro is found from the file at MediaLocation, so unsaved editor changes must be saved
    ' first; declining or a failed save aborts.
    If _OpenEditorMode = EditMediaTypeEnum.SmoothEdit And _IsAudioEdited Then
      If MsgBox("Your changes must be saved before the Extro can be determined." & vbLf & vbLf & "Would you like your item to be saved now?", vbYesNo Or vbQuestion) = MsgBoxResult.No Then Exit Sub
      If Not Await SaveMediaItemAsync() Then Exit Sub
    End If
    Dim silenceThresholDb As Single = _MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB
    _CopyAudioFile = New CopyAudioFileNAudio
    With _CopyAudioFile
      .CopyDescription = "Finding Extro..."
      Dim extroStart As TimeSpan
      ' Uses the custom play gain when enabled, else 0. The extro spans from the detected start to
      ' the media end and is applied only on an OK result with a positive start.
      If .AutoFindExtroBydB(_MediaItem.MediaLocation, _MediaItem.MediaLength.End, silenceThresholDb, New Single?(If(ViewModel.UseCustomPlayGain, ViewModel.CustomPlayGain, 0.0F)), extroStart) = CopyResultEnum.OK AndAlso extroStart > TimeSpan.Zero Then
        _MediaItem.Extro.SetStartAndEnd(extroStart, _MediaItem.MediaLength.End)
        _MediaItem.CheckTimings()
      End If
    End With
    ' Reached whether or not an extro was found, so the progress bar is hidden and the copier
    ' released either way.
    HideProgressBar()
    _CopyAudioFile?.Dispose()
    _CopyAudioFile = Nothing
  End Sub

#End Region

End Class
