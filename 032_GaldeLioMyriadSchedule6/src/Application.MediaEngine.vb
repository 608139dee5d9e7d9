' Routes media engine callbacks for the application: it resolves item locations, reacts to player
' and recorder action events, shuts the engine down and carries out user transport commands.
' Player position notifications quick-play a database item as an overlay. Loop events advance a
' rotating media list and save its next index. Recorder events reserve a personal media id for a
' new recording, delete cancelled items and pass finished ones on. All of this works through the
' shared MyriadDatabase and MediaEngine members.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Prism.Modularity
Imports System.Net.Mail
Imports System.Threading.Tasks
Imports System.Windows.Threading
Imports GaldeLio.Common6.OperationResult
Imports DesktopAppShared
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports Prism.Ioc
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerLayoutJson
Imports GaldeLio.MyriadMediaEditorCore6.VideoBackgroundProvider
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports System.ComponentModel
Imports GaldeLio.AudioMonitorCore6

''' <summary>
''' Interaction logic for Application
''' </summary>
Partial Public Class Application
    Inherits System.Windows.Application
    Implements IAppCallback
    Implements INotifyPropertyChanged

#Region " Media Engine - Playback Handling "

    ''' <summary>
    ''' Hands off to the shared resolver using the directory database. No value comes back, so any
    ''' resolved location has to land on the item that was passed in.
    ''' </summary>
    Public Async Function ResolveMediaLocationAsync(sender As MediaPlayerBase, item As MediaItem) As Task Implements IAppCallback.ResolveMediaLocationAsync
        'this has been already moved out to DbCoreShared lib in later version
        Await DbCoreShared.ResolveMediaItemLocationAsync(item, DirectoryDatabase)
    End Function


#End Region

#Region " Media Engine - Media Recording "

    Private Async Sub HandleMediaEngineActionEvent(sender As MediaEngine, player As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)
        If (player IsNot Nothing) And (e IsNot Nothing) Then
            With e

                Select Case .Action
                    Case MediaPlayerState.PlayerEventArgs.ActionEnum.PositionNotification
                        'Check if the playitem is near to ending then play the next item 
                        If e.NewValue2 > 0 Then
                            ___BRDebug.Append(String.Format("MediaEngine.ActionEvent:PositionNotification '{0}'", e.NewValue2))
                            Dim item = _MyriadDatabase.Media.ReadItem(Convert.ToInt32(e.NewValue2), True)
                            If Not item Is Nothing Then
                                ' The item is quick-played on the sending engine in overlay mode
                                ' and may come from any non-user source.
                                Call QuickPlayMediaItemAsync(sender, New QuickPlayParams(sender, item, QuickPlayMediaModeEnum.Overlay, MediaEngCoreShared.PlayMediaSourceEnum.AnyNonUser, CType(-50, PlayerOrderSettings.ItemTypesEnum)), True)
                            End If
                        End If
                    Case MediaPlayerState.PlayerEventArgs.ActionEnum.LoopMediaItem
                        ' Only rotating media lists advance on a loop. Any other looping item is
                        ' left to the player.
                        If .MediaItem IsNot Nothing AndAlso .MediaItem.ContentType = MyriadCore6.MediaContentTypesEnum.MediaListRotate Then
                            Dim carousel = .MediaItem
                            ' Moves to the entry after the one now playing and wraps past the end.
                            ' For example, with 3 related items and the player on index 2, the
                            ' index becomes 3, which is not below the count, so it resets to 0.
                            Dim index = carousel.RelatedMediaItems.IndexOf(player.MediaId) + 1
                            If index >= carousel.RelatedMediaItems.Count Then
                                index = 0
                            End If
                            carousel.SelectedRelatedMediaItemIndex = index
                            ' Timing is refreshed from the newly selected entry before the index
                            ' is written. This keeps the in-memory item in step with what the
                            ' database will say plays next.
                            carousel.UpdateTimingFromRelated()
                            Await MyriadDatabase.Media.WriteMediaListItemNextToPlayAsync(carousel.MediaId, carousel.SelectedRelatedMediaItemIndex).ConfigureAwait(False)
                            carousel = Nothing
                        End If
                End Select
            End With

        End If
    End Sub

    Private Async Sub _MediaEngine_RecorderActionEvent(sender As MediaEngine, recorderDevice As MediaDeviceBase, e As MediaRecorderAudio.RecorderEventArgs)
        If TypeOf recorderDevice Is MediaRecorderAudio Then
            Select Case e.Action
                ' Init and Start need no application work. Only StartNew needs a media id.
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.Init
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.Start
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.StartNew
                    ' A personal slot is searched for the current user. The flag is True whenever
                    ' the recording was not started by the user.
                    Dim mediaId = MyriadDatabase.Media.FindFirstAvailablePersonalMediaId(_CurrentUser, (e.ActionSource <> MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.User))
                    If mediaId > 0 Then
                        Await DesktopAppShared.RecordMediaItemAsync(mediaId, New DesktopAppShared.RecordMediaItemParams With {.ActionSource = e.ActionSource})
                    Else
                        ' If no free media id was found, the event is marked handled so the sender
                        ' can see that no recording was set up.
                        e.Handled = True
                    End If
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.CancelNew
                    If e.MediaItem IsNot Nothing Then
                        ' When a new recording is cancelled, its placeholder item is removed so
                        ' the reserved media id can be found again.
                        MyriadDatabase.Media.DeleteItemAsync(e.MediaItem.MediaId, Nothing, SuppressApplicationMessageBoxes)
                    End If
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.ReadyForPlay
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.Done
                    ' A completed recording is passed to the shared recorded-item handling.
                    MediaItemRecorded(e.MediaItem)
                Case Else
            End Select
        End If

    End Sub


    Public Async Function TerminateMediaEngineAsync(engine As MediaEngine) As Task
        ___BRDebug.EnterMethod()
        If engine Is Nothing Then
            ___BRDebug.ExitMethod("no mediaengine to unload")
        Else
            With engine
                ' Players are terminated first, and only then is the play-log handler detached and
                ' the logs written. This way the logs are taken from an engine that no longer
                ' plays.
                Await .TerminatePlayersAsync()
                RemoveHandler .NewPlayLogsAvailableEvent, AddressOf NewPlayLogsAvailableEvent
            End With

            Application.WritePlayLogsToDatabaseAsync(engine)

            ' The MediaEngine member is cleared even when the engine passed in is a different
            ' instance.
            MediaEngine = Nothing

            ___BRDebug.ExitMethod()

        End If
    End Function

#End Region

#Region " Media Player - Add Item Handling "


#End Region

#Region " Media Player Handling "


#End Region

#Region " Media Player Handling "

    Private Async Sub MediaPlayerPlayPauseToggle(player As MediaPlayerBase)
        If player IsNot Nothing AndAlso player.State IsNot Nothing Then
            With player
                With .State
                    If .MediaItem IsNot Nothing AndAlso _
                        .MediaItem.HasLength AndAlso _
                        .Status <> MediaPlayerState.StatusEnum.NoMedia AndAlso _
                        .Status <> MediaPlayerState.StatusEnum.Null Then
                        ' While playing with an active loop, the toggle finishes the loop instead
                        ' of pausing. The state tells it whether the loop ends by jumping to the
                        ' end.
                        If .IsPlaying AndAlso .HasActiveLoop Then
                            Await player.CompleteActiveLoopAsync(.ActiveLoopHasJumpToEnd)
                        Else
                            Await player.PlayPauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                        End If
                    End If
                End With
            End With
        End If

    End Sub

    Private Async Sub MediaPlayerPlay(player As MediaPlayerBase)
        If player IsNot Nothing AndAlso player.State IsNot Nothing Then
            With player
                With .State
                    ' Play is refused for items without length, for empty or null status, and when
                    ' the player is already playing, so repeating the command does nothing.
                    If .MediaItem IsNot Nothing AndAlso _
                        .MediaItem.HasLength AndAlso _
                        .Status <> MediaPlayerState.StatusEnum.NoMedia AndAlso _
                        .Status <> MediaPlayerState.StatusEnum.Null AndAlso _
                        .Status <> MediaPlayerState.StatusEnum.Playing Then
                        Await player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                    End If
                End With
            End With
        End If

    End Sub

    Private Async Sub MediaPlayerPause(player As MediaPlayerBase)
        If player IsNot Nothing AndAlso player.State IsNot Nothing Then
            With player
                With .State
                    ' Pause only acts when the status is Playing. A paused or cued player is left
                    ' as it is.
                    If .MediaItem IsNot Nothing AndAlso .MediaItem.HasLength AndAlso .Status <> MediaPlayerState.StatusEnum.NoMedia AndAlso .Status = MediaPlayerState.StatusEnum.Playing Then
                        Await player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                    End If

                End With
            End With
        End If

    End Sub


#End Region


End Class
