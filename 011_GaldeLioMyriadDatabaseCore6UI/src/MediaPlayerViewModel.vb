' Binds one media player to a WPF view: it mirrors the player's state into bindable properties
' such as captions, colours, played and remaining times, a warning countdown, loop indicators and
' thumbnails. It also exposes Prism commands for cue, play, pause, play/pause, close and loop
' discard, and accepts media dropped onto it. The player is held in a WithEvents field, so
' assigning MediaPlayer connects its action, item-changed, position and property-changed events to
' the handlers here. Those handlers recompute derived values and raise PropertyChanged and
' CanExecuteChanged. Each command's can-execute check reads the player's current state. Drops are
' screened by DragOver and again by Drop, then resolved to an item or a list, cued, and restarted
' if the player was playing.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' Implements IDropTarget from the GongSolutions drag-and-drop library and INotifyPropertyChanged
''' for WPF bindings. Most bound properties are backed by fields that the player's event handlers
''' update.
''' </summary>
Public Class MediaPlayerViewModel
    Implements IDropTarget
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for one name. Passing Nothing, as the item-changed handler does,
    ''' tells WPF bindings that every property may have changed.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Only decides the drag effect; nothing is cued here. The checks run in order: data is
    ''' present, replace protection while playing, a media item with length, then a matching content
    ''' type. The first check that fails sets None and returns.
    ''' </summary>
    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            ' An unknown object is being dragged
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        If ProtectFromDragDropReplace AndAlso MediaPlayer.State.IsPlaying Then
            ' Already playing, not allowed to change
            dropInfo.Effects = DragDropEffects.None
            Return
        End If

        Dim mediaItem As MediaItem = GetMediaItemFromObject(dropInfo.Data)
        If mediaItem Is Nothing OrElse mediaItem.HasLength = False Then
            ' An item which is not recognisable as media is being dragged
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        If mediaItem.EffectiveContentType <> _MediaPlayer.DeviceContentType Then
            ' The media is of a different format to the player
            dropInfo.Effects = DragDropEffects.None
            Return
        End If

        dropInfo.Effects = DragDropEffects.Copy Or DragDropEffects.Link Or DragDropEffects.Scroll
    End Sub

#Region "Properties"

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set
            ' Is Nothing OrElse means the first assignment always stores and notifies, even when
            ' Value is also Nothing. After that, only a different database triggers a change.
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Equals(Value) = False Then
                _MyriadDatabase = Value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whichever player is stored: assigning a new
    ''' one detaches the old player's events and attaches the new player's.
    ''' </summary>
    Private WithEvents _MediaPlayer As MediaPlayerBase
    Public Property MediaPlayer() As MediaPlayerBase
        Get
            Return _MediaPlayer
        End Get
        Set(ByVal value As MediaPlayerBase)
            ' The same reference needs no rewiring or refresh, which also makes the second
            ' assignment in the public constructor do nothing.
            If _MediaPlayer Is value Then
                Return
            End If
            _MediaPlayer = value
            If _MediaPlayer IsNot Nothing Then
                ' Calls the handlers directly so captions, loop indicators and times show the new
                ' player's current item and position without waiting for its next events.
                _MediaPlayer_MediaItemChangedEvent(_MediaPlayer, _MediaPlayer.State.MediaItem)
                _MediaPlayer_PositionChangedEvent(_MediaPlayer, _MediaPlayer.State)
            End If
            NotifyPropertyChanged("MediaPlayer")
            ' PlayerVisible depends on the player's PreviewMode, so it is re-announced along with
            ' the player.
            NotifyPropertyChanged("PlayerVisible")
        End Set
    End Property
    ''' <summary>
    ''' Three independent Select blocks run for every action: one notifies properties, one refreshes
    ''' command availability and one sets the connection caption override. One action can match more
    ''' than one block; for example, MediaLoaded both notifies HasLogReference and refreshes the
    ''' commands.
    ''' </summary>
    Private Sub _MediaPlayer_ActionEvent(sender As Object, playerEventArgs As MediaPlayerState.PlayerEventArgs) Handles _MediaPlayer.ActionEvent
        Select Case playerEventArgs.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.None, MediaPlayerState.PlayerEventArgs.ActionEnum.MediaLoaded
                NotifyPropertyChanged("HasLogReference")
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.AudioOutputMuteToggle
                NotifyPropertyChanged("PlayerVisible")
        End Select
        Select Case playerEventArgs.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.None, MediaPlayerState.PlayerEventArgs.ActionEnum.MediaLoaded, MediaPlayerState.PlayerEventArgs.ActionEnum.Pause, MediaPlayerState.PlayerEventArgs.ActionEnum.Play, MediaPlayerState.PlayerEventArgs.ActionEnum.PositionReport, MediaPlayerState.PlayerEventArgs.ActionEnum.StatusReport
                ' BeginInvoke queues the refresh on the application dispatcher instead of running
                ' it inside the handler. When Application.Current is Nothing, no refresh is
                ' queued.
                Application.Current?.Dispatcher.BeginInvoke(New Action(Sub()
                                                                           If playerEventArgs.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.MediaLoaded Then
                                                                               ' After a load, the times are recomputed from the
                                                                               ' sender's state before the commands are
                                                                               ' re-evaluated.
                                                                               Me._MediaPlayer_PositionChangedEvent(sender, sender?.State)
                                                                           End If
                                                                           PlayCommand.RaiseCanExecuteChanged()
                                                                           PlayPauseCommand.RaiseCanExecuteChanged()
                                                                           DiscardLoopCommand.RaiseCanExecuteChanged()
                                                                           PauseCommand.RaiseCanExecuteChanged()
                                                                           CueCommand.RaiseCanExecuteChanged()
                                                                           CloseCommand.RaiseCanExecuteChanged()
                                                                       End Sub))


        End Select
        ' The override caption takes precedence over the computed overlay caption.
        ' DeviceDisconnected clears it so that the computed caption shows again.
        Select Case playerEventArgs.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.DeviceDisconnected
                OverrideOverlayCaption = Nothing
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.Reconnecting
                OverrideOverlayCaption = My.Resources.GeneralResources.ConnectingEllipsisText
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.ConnectionRetrying
                OverrideOverlayCaption = My.Resources.GeneralResources.RetryingConnectionEllipsisText
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.ConnectionLost
                OverrideOverlayCaption = My.Resources.GeneralResources.DisconnectedText
        End Select
    End Sub

    ''' <summary>
    ''' A new item changes captions, loops, times and thumbnails together, so after rebuilding the
    ''' caption and loop list a single notification with Nothing refreshes every binding.
    ''' </summary>
    Private Sub _MediaPlayer_MediaItemChangedEvent(sender As MediaPlayerBase, newMediaItem As MediaItem) Handles _MediaPlayer.MediaItemChangedEvent
        UpdateOverlayCaption()
        UpdateLoopIndicators()
        NotifyPropertyChanged(Nothing)

    End Sub

    ''' <summary>
    ''' Only the player properties that feed UpdateOverlayCaption trigger a rebuild; other property
    ''' changes are ignored here.
    ''' </summary>
    Private Sub _MediaPlayer_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaPlayer.PropertyChanged
        ' Forced caption
        If e.PropertyName.Equals("MediaSegmentCaption") OrElse e.PropertyName.Equals("PreviewMode") OrElse e.PropertyName.Equals("ListMode") OrElse e.PropertyName.Equals("ForceOverlayCaption") Then
            UpdateOverlayCaption()
        End If
    End Sub

    Private _PlayerCaption As String
    Public Property PlayerCaption As String
        Get
            Return _PlayerCaption
        End Get
        Set(value As String)
            If _PlayerCaption Is Nothing OrElse _PlayerCaption.Equals(value) = False Then
                _PlayerCaption = value
                NotifyPropertyChanged("PlayerCaption")
            End If
        End Set
    End Property

    Private _PlayerColor As Color
    Public Property PlayerColor As Color
        Get
            Return _PlayerColor
        End Get
        Set(value As Color)
            If _PlayerColor.Equals(value) = False Then
                _PlayerColor = value
                NotifyPropertyChanged("PlayerColor")
                ' The contrast colour is derived from the background, so it is announced whenever
                ' the background changes.
                NotifyPropertyChanged("PlayerContrastTextColor")
            End If
        End Set
    End Property

    Private _PlayerTextColor As Color
    Public Property PlayerTextColor As Color
        Get
            Return _PlayerTextColor
        End Get
        Set(value As Color)
            If _PlayerTextColor.Equals(value) = False Then
                _PlayerTextColor = value
                NotifyPropertyChanged("PlayerTextColor")
            End If
        End Set
    End Property

    Public ReadOnly Property PlayerContrastTextColor As Color
        Get
            ' Computed on each read from the background colour by GetIdealTextColor; it has no
            ' backing field.
            Return GetIdealTextColor(_PlayerColor)
        End Get
    End Property

    Private _PlayerVisible As Boolean
    Public Overloads Property PlayerVisible As Boolean
        Get
            If _MediaPlayer Is Nothing Then Return False
            ' Preview mode forces the player visible even when the stored flag is False. With no
            ' player it is always hidden.
            Return _PlayerVisible Or _MediaPlayer.PreviewMode
        End Get
        Set(value As Boolean)
            If _PlayerVisible.Equals(value) = False Then
                _PlayerVisible = value
                NotifyPropertyChanged("PlayerVisible")
            End If
        End Set
    End Property

    Private _PlayedTime As TimeSpan
    Public Overloads Property PlayedTime As TimeSpan
        Get
            Return _PlayedTime
        End Get
        Private Set(value As TimeSpan)
            If _PlayedTime.Equals(value) = False Then
                _PlayedTime = value
                NotifyPropertyChanged("PlayedTime")
                NotifyPropertyChanged("PlayedTimeText")
            End If
        End Set
    End Property

    Public Overloads ReadOnly Property PlayedTimeText As String
        Get
            ' Formatted with TrimmedTime as minutes and seconds.
            Return TrimmedTime(_PlayedTime, TrimTimeParts.MinsSecs)
        End Get
    End Property

    Dim _RemainingTimeUp As TimeSpan
    Public Overloads Property RemainingTimeUp As TimeSpan
        Get
            Return _RemainingTimeUp
        End Get
        Private Set(value As TimeSpan)
            If _RemainingTimeUp.Equals(value) = False Then
                _RemainingTimeUp = value
                NotifyPropertyChanged("RemainingTimeUp")
                NotifyPropertyChanged("RemainingTimeUpText")
            End If
        End Set
    End Property

    Public Overloads ReadOnly Property RemainingTimeUpText As String
        Get
            Dim result As String = TrimmedTime(_RemainingTimeUp, TrimTimeParts.MinsSecs)
            ' When an item is loaded, its EndingDescription is appended after the trimmed time;
            ' with no item only the time is shown.
            If _MediaPlayer?.State?.MediaItem IsNot Nothing Then result &= _MediaPlayer.State.MediaItem.EndingDescription()
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Counts down to the end of the active loop. The position handler sets it to zero when no loop
    ''' is active or the loop end has passed.
    ''' </summary>
    Public Overloads Property RemainingTimeToLoopEndUp As TimeSpan
        Get
            Return _RemainingTimeToLoopEndUp
        End Get
        Set(value As TimeSpan)
            If _RemainingTimeToLoopEndUp.Equals(value) = False Then
                _RemainingTimeToLoopEndUp = value
                NotifyPropertyChanged("RemainingTimeToLoopEndUp")
            End If
        End Set
    End Property
    Private _RemainingTimeToLoopEndUp As TimeSpan

    ''' <summary>
    ''' Held as text. The position handler stores a whole number of seconds during intro and segue
    ''' sections and an empty string otherwise.
    ''' </summary>
    Private _WarningSeconds As String
    Public Property WarningSeconds() As String
        Get
            Return _WarningSeconds
        End Get
        Set(value As String)
            If _WarningSeconds Is Nothing OrElse _WarningSeconds.Equals(value) = False Then
                _WarningSeconds = value
                NotifyPropertyChanged("WarningSeconds")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the computed caption from the player: an optional preview prefix, then the first
    ''' non-empty value of forced caption, segment caption, fallback-list text when MediaId is -99,
    ''' or list text (hook or plain). A locked status puts the locked label in front of everything.
    ''' For example, preview with a segment caption gives PreviewText &amp; caption, and when locked
    ''' gives LockedColonText &amp; PreviewText &amp; caption. Requires a player to be set.
    ''' </summary>
    Private Sub UpdateOverlayCaption()
        With _MediaPlayer
            Dim tx As String = IIf(.PreviewMode, My.Resources.GeneralResources.PreviewText, "")
            ' VB string comparison treats Nothing as empty, so > "" is False for both Nothing and
            ' an empty string.
            If .ForceOverlayCaption > "" Then
                tx &= .ForceOverlayCaption
            ElseIf .MediaSegmentCaption > "" Then
                tx &= .MediaSegmentCaption
            ElseIf .MediaId = -99 Then
                tx &= My.Resources.MediaResources.FallbackListText
            ElseIf .ListMode Then
                If .ListHookMode Then
                    tx &= My.Resources.MediaResources.HookListText
                Else
                    tx &= My.Resources.GeneralResources.ListText
                End If
            End If
            If .State.Status = MediaPlayerState.StatusEnum.MediaLockedAction Then
                tx = My.Resources.DatabaseResources.LockedColonText & tx
            End If
            OverlayCaption = tx
        End With
    End Sub
    Private _OverrideOverlayCaption As String
    Public Property OverrideOverlayCaption As String
        Get
            Return _OverrideOverlayCaption
        End Get
        Set(value As String)
            If _OverrideOverlayCaption Is Nothing OrElse _OverrideOverlayCaption.Equals(value) = False Then
                _OverrideOverlayCaption = value
                ' HasOverlayCaption is recomputed from both captions in each caption setter, so it
                ' stays True while either caption has text.
                HasOverlayCaption = _OverrideOverlayCaption > "" OrElse _OverlayCaption > ""
                NotifyPropertyChanged("OverrideOverlayCaption")
                ' The OverlayCaption getter returns the override when it has text, so bindings to
                ' OverlayCaption must also hear about override changes.
                NotifyPropertyChanged("OverlayCaption")
            End If
        End Set
    End Property
    Private _OverlayCaption As String
    Public Overloads Property OverlayCaption As String
        Get
            ' An empty or Nothing override falls through to the computed caption.
            If _OverrideOverlayCaption > "" Then Return _OverrideOverlayCaption
            Return _OverlayCaption
        End Get
        Set(value As String)
            If _OverlayCaption Is Nothing OrElse _OverlayCaption.Equals(value) = False Then
                _OverlayCaption = value
                HasOverlayCaption = _OverrideOverlayCaption > "" OrElse _OverlayCaption > ""
                NotifyPropertyChanged("OverlayCaption")
            End If
        End Set
    End Property

    Private _HasOverlayCaption As Boolean
    Public Property HasOverlayCaption As Boolean
        Get
            Return _HasOverlayCaption
        End Get
        Friend Set(value As Boolean)
            If _HasOverlayCaption.Equals(value) = False Then
                _HasOverlayCaption = value
                NotifyPropertyChanged("HasOverlayCaption")
            End If
        End Set
    End Property

    Public ReadOnly Property HasLogReference As Boolean
        Get
            If _MediaPlayer Is Nothing Then Return False
            ' Any non-zero log reference counts as present. This value is re-announced on the None
            ' and MediaLoaded actions.
            Return _MediaPlayer.LogReference <> 0
        End Get
    End Property

#Region "Loops"

    Private _LoopIndicators As ObservableCollection(Of MediaItemViewLoopIndicatorClass)
    Public Property LoopIndicators As ObservableCollection(Of MediaItemViewLoopIndicatorClass)
        Get
            Return _LoopIndicators
        End Get
        Set(value As ObservableCollection(Of MediaItemViewLoopIndicatorClass))
            If _LoopIndicators Is Nothing OrElse _LoopIndicators.Equals(value) = False Then
                _LoopIndicators = value
                NotifyPropertyChanged("LoopIndicators")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always builds and assigns a fresh collection, so the setter sees a different reference and
    ''' notifies. With no item, the list becomes empty rather than Nothing. Loops are sorted by
    ''' Start, and each indicator gets its loop plus the item's MediaLength end; for example, loops
    ''' starting at 40 s and 10 s appear as 10 s then 40 s.
    ''' </summary>
    Private Sub UpdateLoopIndicators()
        Dim tc As New ObservableCollection(Of MediaItemViewLoopIndicatorClass)
        If _MediaPlayer.State.MediaItem IsNot Nothing Then
            For Each loopItem In _MediaPlayer.State.MediaItem.Loops.OrderBy(Function(l As MediaLoopTiming) l.Start).Select(Function(l As MediaLoopTiming) l).ToList
                Dim newItem As New MediaItemViewLoopIndicatorClass(loopItem, _MediaPlayer.State.MediaItem.MediaLength.End)
                tc.Add(newItem)
            Next
        End If
        LoopIndicators = tc
    End Sub

    ''' <summary>
    ''' Initialized in its declaration, so it exists before either constructor body runs.
    ''' </summary>
    Public Property LoopItemToggleCommand As New DelegateCommand(Of MediaItemViewLoopIndicatorClass)(AddressOf LoopItemClicked)

    ''' <summary>
    ''' Toggles IsEnabledInPlayback in place on the loop of the player's item; the indicator list is
    ''' not rebuilt. A Nothing parameter is ignored.
    ''' </summary>
    Private Sub LoopItemClicked(loopItem As MediaItemViewLoopIndicatorClass)
        If loopItem Is Nothing Then Return
        With loopItem.LoopItem
            .IsEnabledInPlayback = Not .IsEnabledInPlayback
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Replaces the current item's images with only the given one, or clears them when given
    ''' Nothing. It sets the HasImageLocations bit in InformationLevel with Or, so existing bits are
    ''' kept. Nothing happens when no item is loaded. The four thumbnail properties are computed, so
    ''' they are re-announced here.
    ''' </summary>
    Public Sub UpdateImageLocation(newImageLocation As MediaImage)
        If _MediaPlayer?.State?.MediaItem IsNot Nothing Then
            MediaPlayer.State.MediaItem.InformationLevel = MediaPlayer.State.MediaItem.InformationLevel Or MediaItemAdditionalInfoEnum.HasImageLocations
            If newImageLocation Is Nothing Then
                _MediaPlayer.State.MediaItem.ImageLocations.Clear()
            Else
                _MediaPlayer.State.MediaItem.ImageLocations = New ObservableCollection(Of MediaImage)(New MediaImage() {newImageLocation})
            End If
            NotifyPropertyChanged("ImageSmallThumbnail")
            NotifyPropertyChanged("HasImageSmallThumbnail")
            NotifyPropertyChanged("ImageMediumThumbnail")
            NotifyPropertyChanged("HasImageMediumThumbnail")
        End If
    End Sub

    ''' <summary>
    ''' Returns whether a small thumbnail is available or not.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property HasImageSmallThumbnail As Boolean
        Get
            ' > "" treats both Nothing and an empty string as unavailable.
            Return ImageSmallThumbnail > ""
        End Get
    End Property

    ''' <summary>
    ''' Attempts to load a thumbnail to fit the size of this item, unless the view specifies (e.g. taskbar) a smaller size.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ImageSmallThumbnail As String
        Get
            If _MediaPlayer Is Nothing OrElse _MediaPlayer.State.MediaItem Is Nothing Then Return Nothing
            If _MediaPlayer.State?.MediaItem?.ImageLocations Is Nothing Then Return Nothing
            ' Only the first image in ImageLocations is used.
            Dim image As MediaImage = _MediaPlayer?.State?.MediaItem?.ImageLocations?.FirstOrDefault
            ' Blank or whitespace locations become Nothing, so HasImageSmallThumbnail reports
            ' False for them.
            If String.IsNullOrWhiteSpace(image?.SmallThumbnailLocation) Then Return Nothing
            Return image.SmallThumbnailLocation
        End Get
    End Property

    ''' <summary>
    ''' Returns whether a medium-sized thumbnail is available or not.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property HasImageMediumThumbnail As Boolean
        Get
            Return ImageMediumThumbnail > ""
        End Get
    End Property

    ''' <summary>
    ''' Attempts to load a thumbnail to fit the size of this item, unless the view specifies (e.g. taskbar) a smaller size.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ImageMediumThumbnail As String
        Get
            ' Follows the same rules as ImageSmallThumbnail but reads the medium location.
            If _MediaPlayer Is Nothing OrElse _MediaPlayer.State.MediaItem Is Nothing Then Return Nothing
            If _MediaPlayer.State?.MediaItem?.ImageLocations Is Nothing Then Return Nothing
            Dim image As MediaImage = _MediaPlayer?.State?.MediaItem?.ImageLocations?.FirstOrDefault
            If String.IsNullOrWhiteSpace(image?.MediumThumbnailLocation) Then Return Nothing
            Return image.MediumThumbnailLocation
        End Get
    End Property

    ''' <summary>
    ''' Creates the six commands with no player attached; each can-execute check then returns False.
    ''' </summary>
    Private Sub New()
        CloseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) CloseByUser(), Function(a) CanUserClose)
        CueCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) CueByUser(), Function(a) CanCue)
        PlayCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PlayByUser(), Function(a) CanPlay)
        DiscardLoopCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) DiscardLoopAsync(), Function(a) CanDiscardLoop)
        PlayPauseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PlayPauseByUser(), Function(a) CanPlayPause)
        PauseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PauseByUser(), Function(a) CanPause)
    End Sub

    ''' <summary>
    ''' Commands are created before any player is attached because the action handler and the
    ''' ProtectFromClose setter raise CanExecuteChanged on them.
    ''' </summary>
    Private Sub New(player As MediaPlayerBase)
        CloseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) CloseByUser(), Function(a) CanUserClose)
        CueCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) CueByUser(), Function(a) CanCue)
        PlayCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PlayByUser(), Function(a) CanPlay)
        DiscardLoopCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) DiscardLoopAsync(), Function(a) CanDiscardLoop)
        PlayPauseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PlayPauseByUser(), Function(a) CanPlayPause)
        PauseCommand = New DelegateCommand(Of MediaPlayerBase)(Sub(a) PauseByUser(), Function(a) CanPause)
        If player Is Nothing Then Return
        MediaPlayer = player
        ' A purely numeric caption equal to the player's Reference gets the player label prefix.
        ' For example, caption "3" on player 3 becomes PlayerText & "3", while caption "7" on
        ' player 3, or any non-numeric caption, is used as it is.
        Dim tx As String = player.Settings.Caption
        If tx > "" Then
            If IsNumeric(tx) AndAlso Val(tx) = player.Reference Then
                tx = My.Resources.MediaEngineResources.PlayerText & tx
            End If
        End If
        PlayerCaption = tx
        ' The background and text colours come from the dark or the light settings pair, depending
        ' on the current theme.
        PlayerColor = If(TelerikMethods.Current.IsDarkTheme, player.Settings.BackColorDark, player.Settings.BackColorLight)
        PlayerTextColor = If(TelerikMethods.Current.IsDarkTheme, player.Settings.TextColorDark, player.Settings.TextColorLight)
        PlayerVisible = player.Settings.IsAlwaysVisible
    End Sub

    Public Sub New(mediaPlayer As MediaPlayerBase, database As MyriadDatabase)
        ' Delegates to the private constructor, which already assigns the player. The later
        ' MediaPlayer assignment then meets the same-reference check and does nothing.
        Me.New(mediaPlayer)
        If mediaPlayer Is Nothing Then Return
        Me.MyriadDatabase = database
        Me.MediaPlayer = mediaPlayer
    End Sub

    Private _ProtectFromClose As Boolean
    Public Property ProtectFromClose As Boolean
        Get
            Return _ProtectFromClose
        End Get
        Set(value As Boolean)
            If _ProtectFromClose.Equals(value) = False Then
                _ProtectFromClose = value
                ' Changing the protection alters CanUserClose, so the close command is
                ' re-evaluated at once.
                CloseCommand.RaiseCanExecuteChanged()
                NotifyPropertyChanged("ProtectFromClose")
            End If
        End Set
    End Property

    Private _ProtectFromDragDropReplace As Boolean
    ''' <summary>
    ''' DragOver and Drop check this flag: while it is set and the player is playing, drops are
    ''' refused.
    ''' </summary>
    Public Property ProtectFromDragDropReplace As Boolean
        Get
            Return _ProtectFromDragDropReplace
        End Get
        Set(value As Boolean)
            If _ProtectFromDragDropReplace.Equals(value) = False Then
                _ProtectFromDragDropReplace = value
                NotifyPropertyChanged("ProtectFromDragDropReplace")
            End If
        End Set
    End Property

#End Region

#Region "Player Functions"

    Public Property CloseCommand As DelegateCommand(Of MediaPlayerBase)

    Public Property CueCommand As DelegateCommand(Of MediaPlayerBase)
    ''' <summary>
    ''' False with no item, an item without length, a locked or loading status, or once the media
    ''' end is reached.
    ''' </summary>
    Public Overridable Function CanCue() As Boolean
        If _MediaPlayer?.State?.MediaItem Is Nothing Then Return False
        With _MediaPlayer.State
            If .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLoading Then Return False
            If .MediaEndReached Then Return False
        End With
        Return True
    End Function

    Private Sub CueByUser()
        _MediaPlayer?.ReCueAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser)
    End Sub

    Public Property PlayCommand As DelegateCommand(Of MediaPlayerBase)
    ''' <summary>
    ''' Unlike CanCue, a loading status is allowed, but an already playing status is not.
    ''' </summary>
    Public Function CanPlay() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        With _MediaPlayer.State
            If .MediaItem Is Nothing OrElse .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaPlaying Then Return False
            If .MediaEndReached Then Return False
        End With
        Return True
    End Function

    Public Property DiscardLoopCommand As DelegateCommand(Of MediaPlayerBase)
    ''' <summary>
    ''' Requires an active loop in addition to a loaded item with length and an unlocked status.
    ''' </summary>
    Public Overridable Function CanDiscardLoop() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        With _MediaPlayer.State
            If .HasActiveLoop = False Then Return False
            If .MediaItem Is Nothing OrElse .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
        End With
        Return True
    End Function

    Public Property PlayPauseCommand As DelegateCommand(Of MediaPlayerBase)
    ''' <summary>
    ''' Allowed in both playing and paused states; only an unknown status, a lock, or the lack of an
    ''' item with length disables it.
    ''' </summary>
    Public Overridable Function CanPlayPause() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        With _MediaPlayer.State
            If .MediaItem Is Nothing OrElse .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaUnknown Then Return False
        End With
        Return True
    End Function

    Public Property PauseCommand As DelegateCommand(Of MediaPlayerBase)
    ''' <summary>
    ''' Disabled while paused or loading, so it is enabled in other statuses such as playing.
    ''' </summary>
    Public Overridable Function CanPause() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        With _MediaPlayer.State
            If .MediaItem Is Nothing OrElse .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaPaused Or .Status = MediaPlayerState.StatusEnum.MediaLoading Then Return False
        End With
        Return True
    End Function

    ''' <summary>
    ''' Uses the same conditions as CanPlayPause; CanUserClose adds the protection rule on top.
    ''' </summary>
    Public Overridable Function CanClose() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        With _MediaPlayer.State
            If .MediaItem Is Nothing OrElse .MediaItem.HasLength = False Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaLockedAction Then Return False
            If .Status = MediaPlayerState.StatusEnum.MediaUnknown Then Return False
        End With
        Return True
    End Function

    Public Overridable Function CanUserClose() As Boolean
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return False
        ' Protection only blocks closing while playing, so a paused or cued player can still be
        ' closed by the user.
        If _MediaPlayer.State.Status = MediaPlayerState.StatusEnum.MediaPlaying And ProtectFromClose Then Return False
        Return CanClose()
    End Function

#End Region

    ''' <summary>
    ''' Converts the player's reported times into displayed values. With a play rate, times are
    ''' divided by it; for example, 30 s reported at rate 1.5 shows as 20 s played.
    ''' </summary>
    Private Sub _MediaPlayer_PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState) Handles _MediaPlayer.PositionChangedEvent
        If senderState Is Nothing Then Return
        With senderState
            PlayedTime = If(.HasPlayRate, TimeSpan.FromSeconds(.PlayedTimeReported.TotalSeconds / .PlayRate), .PlayedTimeReported)
            ' Sections below Extro in the enum's numeric order count down to the extro. From Extro
            ' onwards, the reported remaining time is used.
            Dim remaining As TimeSpan = If(.CurrentSection < MediaPlayerState.CurrentSectionEnum.Extro, .RemainingTimeToExtro, .RemainingTimeReported)
            If .HasPlayRate Then remaining = TimeSpan.FromSeconds(remaining.TotalSeconds / .PlayRate)
            RemainingTimeUp = RoundUpToSecond(remaining)
            If .ActiveLoop IsNot Nothing Then
                ' For example, a loop ending at 45 s with 42.3 s played gives 2.7 s, which is
                ' passed to RoundUpToSecond. Once past the loop end, the countdown is zero rather
                ' than negative.
                If .PlayedTimeActual <= .ActiveLoop.End Then
                    RemainingTimeToLoopEndUp = RoundUpToSecond(.ActiveLoop.End - .PlayedTimeActual)
                Else
                    RemainingTimeToLoopEndUp = TimeSpan.Zero
                End If
            Else
                RemainingTimeToLoopEndUp = TimeSpan.Zero
            End If
            Dim ws As Short = 0
            Select Case .CurrentSection
                Case MediaPlayerState.CurrentSectionEnum.PreIntro, MediaPlayerState.CurrentSectionEnum.Intro
                    ' Intro plays from start of mediaLimit start; give warning on reported remaining as mediaLimit.start finishes with intro?
                    If .MediaItem IsNot Nothing Then ws = Math.Ceiling((.MediaItem.Intro.End - .PlayedTimeReported - .MediaItem.MediaLength.Start).TotalSeconds)
                    WarningSeconds = ToInvariantString(ws)
                Case MediaPlayerState.CurrentSectionEnum.PreSegue, MediaPlayerState.CurrentSectionEnum.Segue
                    ' Give warning on extro remaining
                    ws = Math.Ceiling(.RemainingTimeToExtro.TotalSeconds)
                    WarningSeconds = ToInvariantString(ws)
                Case Else
                    ws = 0
                    ' Outside intro and segue sections the warning text is cleared rather than set
                    ' to zero.
                    WarningSeconds = ""
            End Select
        End With
    End Sub


#Region "Player Commands"

#End Region


    ''' <summary>
    ''' An optional async check that Drop runs on the copied item. When it is set and returns False,
    ''' the drop is refused.
    ''' </summary>
    Public Property CheckMediaItemDelegate As CheckMediaItemFunctionAsync

    Public Delegate Function CheckMediaItemFunctionAsync(ByVal sender As Object, ByVal item As MediaItem) As Task(Of Boolean)

#Region "s"

    ''' <summary>
    ''' Command handler: it returns when there is no player or state, and otherwise asks the player
    ''' to play as a user action.
    ''' </summary>
    Private Async Sub PlayByUser()
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return
        Dim result As Boolean = Await _MediaPlayer.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser)
    End Sub

    ''' <summary>
    ''' Returns unless CanDiscardLoop holds at call time. Otherwise it completes the active loop,
    ''' passing that loop's JumpToEnd setting.
    ''' </summary>
    Private Async Sub DiscardLoopAsync()
        If CanDiscardLoop() = False Then Return
        With _MediaPlayer
            Dim result As Boolean
            Select Case .State.Status
                Case Else
                    result = Await .CompleteActiveLoopAsync(.State.ActiveLoop.JumpToEnd)
            End Select
        End With
    End Sub

    Private Async Sub PlayPauseByUser()
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return
        Dim result As Boolean = Await _MediaPlayer.PlayPauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser)
    End Sub

    Private Async Sub PauseByUser()
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing Then Return
        Dim result As Boolean = Await _MediaPlayer.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser)
    End Sub

    ''' <summary>
    ''' Repeats the CanUserClose protection rule, so a playing, protected player is not closed even
    ''' when this runs directly.
    ''' </summary>
    Private Async Sub CloseByUser()
        If _MediaPlayer Is Nothing OrElse _MediaPlayer.State Is Nothing OrElse
                (_MediaPlayer.State.Status = MediaPlayerState.StatusEnum.MediaPlaying And ProtectFromClose) Then
            Return
        End If
        Dim result As Boolean = Await _MediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser)
    End Sub

#End Region

    ''' <summary>
    ''' Repeats the DragOver checks and adds log-item detection. It then runs the optional check
    ''' delegate, resolves what to play for the target station, cues it, and restarts playback if
    ''' the player was playing before the drop.
    ''' </summary>
    Public Async Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            ' An unknown object is being dragged
            dropInfo.Effects = DragDropEffects.None
            Return
        End If

        ' Find item type dragged
        Dim dragItem As MediaItem
        ' Defaults to a user action from the media library; a log-item drop also supplies its log
        ' and scheduler references.
        Dim playParams As New MediaPlayerBase.ItemParams(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.ByUser, MediaEngCoreShared.PlayMediaSourceEnum.MediaLibrary)
        Dim dragLogItem As LogItem = GetLogItemFromObject(dropInfo.Data)
        If dragLogItem IsNot Nothing Then
            ' Media is dragged from a log; tell the player this
            playParams.PlayMediaSource = MediaEngCoreShared.PlayMediaSourceEnum.MediaLibrary
            playParams.LogReference = dragLogItem.Reference
            playParams.SchedulerReference = dragLogItem.ExtSchedulerReference
            dragItem = dragLogItem.MediaItem
        Else
            dragItem = GetMediaItemFromObject(dropInfo.Data)
        End If

        If dragItem Is Nothing Then
            ' An unknown object is being dragged
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        If dragItem Is Nothing OrElse dragItem.HasLength = False Then
            ' An item which is not recognisable as media is being dragged
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        If ProtectFromDragDropReplace AndAlso _MediaPlayer.State.IsPlaying Then
            ' Already playing, not allowed to change
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        If dragItem.EffectiveContentType <> _MediaPlayer.DeviceContentType Then
            ' The media is of a different format to the player
            dropInfo.Effects = DragDropEffects.None
            Return
        End If
        ' The rest of the drop works on the DeepCopy result, so the check delegate, the resolver
        ' and OnFirstPlay all see that object rather than the dragged one.
        dragItem = dragItem?.DeepCopy

        If CheckMediaItemDelegate IsNot Nothing Then
            Dim checkResult As Boolean = Await CheckMediaItemDelegate.Invoke(Me, dragItem)
            If checkResult = False Then
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
        End If

        Dim feed As Integer?
        Dim station As Integer? = Nothing
        If dropInfo.VisualTarget IsNot Nothing Then
            ' Walks up from the drop target to the enclosing station tile. The station and
            ' attribute IDs are each passed through Max with 0.
            Dim targetView As IViewTileStation = FindParentViewTile(Of IViewTileStation)(dropInfo.VisualTarget)

            If TypeOf targetView Is IViewTileStation Then
                station = Max(targetView.StationId, 0)
                feed = Max(targetView.AttributesStationId, 0)
            End If
        End If

        ' Resolves what to play for the station at the current UTC time. The result may hold a
        ' single item or a list, and it flags rotating items.
        Dim result = MediaEngCoreShared.ResolveActualMediaToPlay(dragItem, station, Nothing, Date.UtcNow, playParams.LogReference)
        If result.ItemToPlay Is Nothing Then
            dropInfo.Effects = DragDropEffects.None
            Return
        End If

        ' Captured before cueing, since cueing can change the status; it decides afterwards
        ' whether playback is restarted.
        Dim pl As Boolean = _MediaPlayer.State.Status = MediaPlayerState.StatusEnum.MediaPlaying
        ' A list result is cued as a list, and otherwise the single item is cued. A failed cue
        ' refuses the drop.
        If result.ItemsList IsNot Nothing Then
            Dim loadResult As Boolean = Await _MediaPlayer.CueListAsync(result.ItemsList, playParams)
            If loadResult = False Then
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
        Else
            Dim loadResult As Boolean = Await _MediaPlayer.CueItemAsync(result.ItemToPlay, playParams)
            If loadResult = False Then
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
        End If

        ' For rotating items, the first non-preview play writes the next index to the database,
        ' wrapping to the start. For example, index 2 of 3 items gives 3, which wraps to 0.
        If result.IsRotatingItem And _MyriadDatabase IsNot Nothing Then
            _MediaPlayer.OnFirstPlay = Async Sub(sender As MediaPlayerBase, playedItem As MediaItem)
                                           ' Advance fallback list even though played normally - we determined this is fallback from the range of media items handed to the player
                                           ' Operate on database object to keep database element up to date (not sure entirely sure this this is how it ought to be treated, but it works)
                                           Try
                                               If sender.PreviewMode = False Then
                                                   Dim nextPos As Integer = dragItem.SelectedRelatedMediaItemIndex + 1
                                                   If nextPos >= dragItem.RelatedMediaItems.Count Then nextPos = 0
                                                   Await _MyriadDatabase.Media.WriteMediaListItemNextToPlayAsync(dragItem.MediaId, nextPos).ConfigureAwait(False)
                                               End If
                                           Catch ex As Exception

                                           End Try
                                       End Sub
        End If

        If pl Then
            ' The automatic restart uses the Detect source rather than ByUser.
            Dim result2 = Await _MediaPlayer.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Detect)
        End If

        ' Copy is reported only after every check, the cue and any restart have succeeded.
        dropInfo.Effects = DragDropEffects.Copy
    End Sub

End Class
