Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup

Imports GaldeLio.Common6.Extensions
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Common6.Utility

Partial Public Class SmoothEditWindow
#Region "Window procedures"

  Private Async Sub SmoothEditWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    Dim TP As MediaPlayerBase

    ___BRDebug.EnterMethod()

    ' This runs on every activation, before the first-activation check. It pulses SmoothEditActive
    ' high and EditorRecordStarted low for one second.
    If _HardwareManager IsNot Nothing Then _HardwareManager.SetHardwareStatusLines(Of MyriadPlayoutCore6.Hardware.MediaEditorStatus)(MyriadPlayoutCore6.Hardware.MediaEditorStatus.SmoothEditActive, HardCoreClient6.HardwareLineStateEnum.High, TimeSpan.FromSeconds(1), "SmoothEditActivated") : _HardwareManager.SetHardwareStatusLines(Of MyriadPlayoutCore6.Hardware.MediaEditorStatus)(MyriadPlayoutCore6.Hardware.MediaEditorStatus.EditorRecordStarted, HardCoreClient6.HardwareLineStateEnum.Low, TimeSpan.FromSeconds(1), "SmoothEditActivated")

    If _IsLoaded = True Then
      ___BRDebug.ExitMethod()
      Exit Sub
    End If

    ' _IsLoaded stays False here, so a later activation retries once a media item is set.
    If _MediaItem Is Nothing Then
      ___BRDebug.ExitMethod("No media item yet")
      Exit Sub
    End If

    _IsLoaded = True

    If _MediaItem.MediaId <> 0 Then

      ' Closes the SmoothEdit deck player and every other editor player, but only for a stored
      ' item with a non-zero MediaId.
      For Each TP In My.Application.MediaEngine.MediaPlayers.Players.Values.Where(Function(p) p.PlayerId = BRSettings.MediaDeckAudioEditSmooth Or p.IsEditor = True)
        Await TP.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
      Next

    End If

    UpdateButtons()

    ___BRDebug.ExitMethod("finished first activation")
    Exit Sub

  End Sub

  Private Async Sub SmoothEditWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    ' Set the application language to the culture name

    Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)

    ' load our Audio Edit control

    LoadEditorControl()
    IsLoading = True
    Await LoadSettingsAsync()

    ' create a Media Command Editor

    MediaCommandEditor = New MyriadPlayoutCore6.UI.MediaCommandEditor(WebView2Grid, _MyriadDatabase, ViewModel)

    ' and set up the visuals

    AllowEditInformation = True
    Await ClearDetailsAsync(DetailsFlagsEnum.None)

  End Sub

  Private Async Sub SmoothEditWindow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

    Select Case e.Key

      ' want to cancel out of here ?
      Case Key.Escape

        e.Handled = True

        ' A playing editor is stopped and Escape then goes on to close. A paused editor ignores
        ' Escape.
        Select Case TransportStatus

          Case SmoothEditTransportStatusEnum.Playing
            ' the StopPause button calls "StopPausePlayback"

            Await StopPlaybackAsync()

          Case SmoothEditTransportStatusEnum.Paused
            Exit Sub

        End Select

        ' True means the window must stay open, for example because work is running or the user
        ' cancelled.
        If Await CancelHideAsync() = True Then Exit Sub

        Await CloseMeAsync(False)

      Case Else ' Not a known key

    End Select

  End Sub

  Private Async Sub SmoothEditWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
    ___BRDebug.EnterMethod2(DebugMode.Verbose, "")

    ' Set just before that second Close call, so the repeated Closing event passes straight
    ' through.
    If _AllowClose Then
      ___BRDebug.ExitMethod2(DebugMode.Verbose, "Close allowed")
      Exit Sub
    End If

    ' An Async Sub handler returns to WPF at its first Await, so the close must be cancelled here,
    ' before any Await. The real close happens later through a second Me.Close call.
    e.Cancel = True

    Try

      ' call CancelHide first to properly close the edit control window

      If Await CancelHideAsync() = True Then
        e.Cancel = True
        ___BRDebug.ExitMethod2(DebugMode.Verbose, "User cancelled")
        Exit Sub
      End If

    Catch ex As Exception
      ' If CancelHideAsync throws, the error is logged and the window stays open.
      ___BRDebug.AppendException(DebugMode.Verbose, ex)
      ___BRDebug.ExitMethod2(DebugMode.Verbose, "Exception during CancelHide")
      Exit Sub
    End Try

    ' Only the standalone window closes itself after a successful CloseMeAsync. Otherwise it stays
    ' open.
    If Await CloseMeAsync(True) = True Then
      If ShowStandaloneFeatures Then
        _AllowClose = True
        Me.Close()
      End If
    Else
      e.Cancel = True
    End If

    ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
    Exit Sub

  End Sub

#End Region

#Region "Settings"
#End Region

#Region "Methods handlng inputs from our Mixing Desk"

  Public Async Function CancelHideAsync() As Task(Of Boolean)

    ' used to close us

    ' return true if we don't actually close, but have to wait ...

    ' if inhibited from unloading then return, and do nothing

    If _InhibitUnloading = True Then
      ' Already inside an unload, such as while the save prompt or the save is awaited. Re-entrant
      ' calls back off silently.
      Return True
    End If

    ' if the media item is loading then dont unload

    If _IsLoading = True Then
      MessageBox.Show("You must wait until the Media Editor has finished opening this media item!", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
      Return True
    End If

    If _IsSaving = True Then
      MessageBox.Show("You must wait until the Media Editor has finished saving this media item!", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
      Return True
    End If

    If _IsWorking = True Then
      MessageBox.Show("You must wait until the Media Editor has finished working on this media item!", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
      Return True
    End If

    If _TransportStatus = SmoothEditTransportStatusEnum.Playing Then
      Await StopPlaybackAsync()
    End If

    With _AxEditor

      ' The status is checked again after the transport stop above, because the control may still
      ' report Playing or Paused.
      If .Status = PSQAudioEditorAx.PSQAudioEditorStatus.Playing Then
        Await StopPlaybackAsync()
      End If

      If .Status = PSQAudioEditorAx.PSQAudioEditorStatus.Paused Then
        ' should nver really get here - no Pause or Stop here
        Await StopPlaybackAsync()
      End If

      ' prevent unloading during save, etc.

      _InhibitUnloading = True

      ' make sure we don't have the editor recording or playing

      If .Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Idle Then

        Select Case .Status

          Case PSQAudioEditorAx.PSQAudioEditorStatus.Recording
            MessageBox.Show("You cannot close this window while audio is being recorded!", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)

          Case Else
            MessageBox.Show("You cannot close this window until the editor has finished its current action!", ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)

        End Select

        ' Every early return after this point resets _InhibitUnloading, so later close attempts
        ' are not blocked.
        _InhibitUnloading = False
        Return True

      End If

    End With

    ' if we have a media item then see if we should save it

    If _MediaItem IsNot Nothing Then

      ' yes -> see if we want to write our audio

      If _IsEdited Then

        ' Yes is the default button. No falls through, and the edits are dropped by ClearEdits
        ' below.
        Select Case MessageBox.Show($"Do you want to save the changes you made to media item '{_MediaItem.ToString}'?", ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)

          Case MessageBoxResult.Yes
            ' A failed save keeps the window open with the edits kept.
            If Await SaveMediaItemAsync() = False Then
              ' something went wrong
              _InhibitUnloading = False
              Return True
            End If
            ' Getting here and editing is still true means that we should not save, but should still exit so as to clear item details
          Case MessageBoxResult.Cancel
            _InhibitUnloading = False
            Return True
          Case MessageBoxResult.No

          Case Else

        End Select

      End If

      If _MediaItem.MediaId <> 0 Then
        ' if media item is new and has no length then delete it
        Try
          ' The item is read again from the database. Only a zero-length item still titled
          ' NEW_MEDIA_STRING is deleted as a tidy-up. The delete is not awaited. A failure to read
          ' the item does not stop the close.
          Dim MI As MediaItem = My.Application.MyriadDatabase.Media.ReadItem(_MediaItem.MediaId, False)
          If MI IsNot Nothing Then
            With MI
              If .TotalLength = TimeSpan.Zero And .ItemTitle = NEW_MEDIA_STRING Then
                ' delete the media item without a progress class, but setting the source flags to show NOT interactive (tidy-up)

                _MyriadDatabase.Media.DeleteItemAsync(_MediaItem.MediaId, Nothing, MyriadMedia.WriteMediaItemFlags.ComeFromTidyUp)

              End If
            End With
          End If
        Catch ex As Exception

        End Try

      End If

    End If

    ' finally we can unload it all

    _InhibitUnloading = False

    ' This is reached only when nothing blocked the unload.
    ClearEdits()

    ' return that we have done this with no problems

    Return False

  End Function

#End Region

End Class
