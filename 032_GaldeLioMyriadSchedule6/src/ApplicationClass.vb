' Carries out three user-triggered actions on the Application class: re-cueing a player's media,
' closing it, and starting a recording into the current user's personal media range. The two
' player methods first check that the player holds a media item with a length, then call the
' player's async method, tagged as a user action. The recording method asks the database for a
' free personal media ID and passes it to the shared recording routine with default parameters.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.Publishing6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports Prism.Commands
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports Azure.Core
Imports System.IO
Imports System.Windows.Controls
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.MyriadSchedule6.V
Imports Telerik.Windows.Controls.RibbonView
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6

Partial Public Class Application
    Inherits System.Windows.Application
    Implements IAppCallback, INotifyPropertyChanged


    ''' <summary>
    ''' Cue the file from the player
    ''' </summary>
    ''' <param name="player">The player</param>
    Private Async Sub MediaPlayerReCue(player As MediaPlayerBase)
        ' Returns quietly when there is no player, state or media item, or when the item has no
        ' length, so the call is a no-op rather than an error.
        If player Is Nothing OrElse player.State Is Nothing OrElse player.State.MediaItem Is Nothing OrElse Not player.State.MediaItem.HasLength Then Return

        ' Beyond the checks already made above, this also skips the re-cue when the loaded file is
        ' in the error or closed state.
        If player IsNot Nothing AndAlso player.State IsNot Nothing AndAlso player.State.MediaItem IsNot Nothing AndAlso player.State.MediaItem.HasLength AndAlso (player.State.Status <> CByte(MediaPlayerState.StatusEnum.ErrorMediaFile)) AndAlso player.State.Status <> CByte(MediaPlayerState.StatusEnum.ClosedMediaFile) Then
            Await player.ReCueAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
        End If
    End Sub


    ''' <summary>
    ''' Close the file in the player
    ''' </summary>
    ''' <param name="player">The player</param>
    Private Async Sub MediaPlayerClose(player As MediaPlayerBase)

        ' Same early exit as the re-cue: nothing to close without a media item that has a length.
        If player Is Nothing OrElse player.State Is Nothing OrElse player.State.MediaItem Is Nothing OrElse Not player.State.MediaItem.HasLength Then Return

        ' Also refuses to close a file in the error or not-specified state, or a playing file when
        ' a user is logged in whose player preferences prevent running media being closed.
        If player IsNot Nothing AndAlso player.State IsNot Nothing AndAlso player.State.MediaItem IsNot Nothing AndAlso player.State.MediaItem.HasLength AndAlso (player.State.Status <> CByte(MediaPlayerState.StatusEnum.ErrorMediaFile)) AndAlso (player.State.Status <> CByte(MediaPlayerState.StatusEnum.NotSpecified)) AndAlso Not ((CurrentUser IsNot Nothing) AndAlso (player.State.Status = MediaPlayerState.StatusEnum.PlayingMediaFile And CurrentUser.Preferences.Players.PreventRunningMediaBeingClosed)) Then
            Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
        End If
    End Sub


    ''' <summary>
    ''' record to the first available blank entry in the personal range!
    ''' </summary>
    Private Async Sub RecordIntoPersonalRangeAsync()
        'search for a blank space in the personal range
        Dim MediaId As Integer

        'find first available media ID
        If MyriadDatabase IsNot Nothing Then
            ' Without a database nothing is recorded, because no ID can be looked up.
            MediaId = MyriadDatabase.Media.FindFirstAvailablePersonalMediaId(_CurrentUser, False)
            ' Only a positive ID is used; any other result means no recording is started.
            If MediaId > 0 Then
                'get default parameters for recording
                Dim params As DesktopAppShared.RecordMediaItemParams = New DesktopAppShared.RecordMediaItemParams With {.ActionSource = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User}
                ' Each call records into the first free ID at the time of the lookup.
                Await DesktopAppShared.RecordMediaItemAsync(MediaId, params)
            End If
        End If
    End Sub

End Class
