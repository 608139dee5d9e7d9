' Abstract base for media players: it holds a MediaPlayerState, turns that state's events into
' player-level events, and declares the async cue, play, seek, volume and fade operations that
' derived players implement. Requests go out through the two action events. PreviewActionEvent
' lets listeners veto a change by setting Handled. ActionEvent reports a change that has been
' applied, after LogReference, ExtSchedulerReference and PlayMediaSource have been filled in from
' the player. CheckCanProceed gates operations on initialisation, the Locked status and whether
' the media item is usable. Reaching a segment end closes the player through CloseAsync.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.AudioPlayer
Imports GaldeLio.Multimedia6
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState

''' <summary>
''' Base class for media device wrapper classes
''' </summary>
''' <remarks></remarks>
<DataContract>
Public MustInherit Class MediaPlayerBase
    Inherits MediaDeviceBase

    ''' <summary>
    ''' Read by CheckCanProceed, which refuses every guarded operation while this is False.
    ''' </summary>
    Protected _Initialised As Boolean = False
    Protected _PreviewMode As Boolean
    Private _IsFadeOutClosing As Boolean
    Private _IsFadeOutClosingNotified As Boolean
    Private _FadingOutNotifyLevel As Single

    ''' <summary>
    ''' Because this field is WithEvents, assigning a new state object through State moves every
    ''' Handles _State.* handler below onto the new object. Events from the replaced state then stop
    ''' reaching this player.
    ''' </summary>
    Protected WithEvents _State As MediaPlayerState
    Protected _ListMode As Boolean

    ''' <summary>
    ''' Starts at None, so MediaSegmentCaption returns an empty string until a segment type is
    ''' assigned.
    ''' </summary>
    Private _MediaSegmentType As SegmentTypeEnum = SegmentTypeEnum.None

    ''' <summary>
    ''' This event maybe used to intercept an action set to Pending
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PreviewActionEvent(sender As MediaPlayerBase, e As PlayerEventArgs)

    ''' <summary>
    ''' Fills LogReference only when it is 0 and ExtSchedulerReference only when it is blank, so
    ''' values the caller set are kept. Unlike TriggerActionEvent, it leaves PlayMediaSource as the
    ''' caller supplied it. The event is raised even when e is Nothing.
    ''' </summary>
    Protected Sub TriggerPreviewActionEvent(sender As MediaPlayerBase, e As PlayerEventArgs)
        If e IsNot Nothing Then
            With e
                If .LogReference.Equals(0) Then
                    .LogReference = LogReference
                End If
                If String.IsNullOrWhiteSpace(.ExtSchedulerReference) Then
                    .ExtSchedulerReference = ExtSchedulerReference
                End If
            End With
        End If
        RaiseEvent PreviewActionEvent(sender, e)
    End Sub

    Public Event ActionEvent(sender As MediaPlayerBase, e As PlayerEventArgs)

    ''' <summary>
    ''' Applies the same defaults as TriggerPreviewActionEvent, but always overwrites
    ''' PlayMediaSource with the player's current value, so ActionEvent listeners see the source
    ''' actually in use.
    ''' </summary>
    Protected Sub TriggerActionEvent(sender As MediaPlayerBase, e As PlayerEventArgs)
        If e IsNot Nothing Then
            With e
                If .LogReference.Equals(0) Then
                    .LogReference = LogReference
                End If
                If String.IsNullOrWhiteSpace(.ExtSchedulerReference) Then
                    .ExtSchedulerReference = ExtSchedulerReference
                End If
                .PlayMediaSource = PlayMediaSource
            End With
        End If
        RaiseEvent ActionEvent(sender, e)
    End Sub

    Public Event PlayerError(sender As MediaPlayerBase, e As PlayerErrorEventArgs)
    ''' <summary>
    ''' Always reports Me as the sender, unlike the action triggers, which take an explicit sender.
    ''' </summary>
    Protected Sub TriggerPlayerError(e As PlayerErrorEventArgs)
        RaiseEvent PlayerError(Me, e)
    End Sub

    Private _Settings As PlayerSettings
    Public Property Settings As PlayerSettings
        Get
            Return _Settings
        End Get
        Set(value As PlayerSettings)
            ' When no settings are held yet, any assignment (even Nothing) is stored and notified.
            ' Otherwise PlayerSettings.Equals decides whether anything changed.
            If (_Settings Is Nothing) OrElse (Not _Settings.Equals(value)) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property

    Public ReadOnly Property Caption As String
        Get
            ' With no Settings this is Nothing, and the VB string comparison below treats Nothing
            ' as empty, so Nothing is returned unchanged.
            Dim result As String = Settings?.Caption
            If result > "" Then
                ' A purely numeric caption that equals this player's Reference gets the localised
                ' player text put in front. For example, Caption "3" with Reference 3 becomes
                ' "<PlayerText> 3", while Caption "4" with Reference 3 stays "4". CInt rounds
                ' decimal strings, so "2.5" is compared as 2.
                If IsNumeric(result) Then
                    If CInt(result) = Reference Then
                        result = String.Format("{0} {1}", My.Resources.MediaEngineResources.PlayerText, result)
                    End If
                End If
            End If
            Return result
        End Get
    End Property

    <DataMember>
    Public Property MediaSegmentType As SegmentTypeEnum
        Get
            Return _MediaSegmentType
        End Get
        Set(value As SegmentTypeEnum)
            ' MediaSegmentCaption is derived from this value, so binding clients are told that it
            ' changed too.
            If Not _MediaSegmentType.Equals(value) Then
                _MediaSegmentType = value
                NotifyPropertyChanged("MediaSegmentType")
                NotifyPropertyChanged("MediaSegmentCaption")
            End If
        End Set
    End Property

    Private _ForceOverlayCaption As String
    <DataMember>
    Public Property ForceOverlayCaption As String
        Get
            Return _ForceOverlayCaption
        End Get
        Set(value As String)
            ' When the stored caption is Nothing, any assignment raises a notification, including
            ' assigning Nothing again.
            If (_ForceOverlayCaption Is Nothing) OrElse (Not _ForceOverlayCaption.Equals(value)) Then
                _ForceOverlayCaption = value
                NotifyPropertyChanged("ForceOverlayCaption")
            End If
        End Set
    End Property

    <DataMember>
    Public ReadOnly Property MediaSegmentCaption As String
        Get
            ' None maps to an empty string. Any other value is shown as the description text
            ' returned by EnumFunctions.GetEnumDescription.
            If _MediaSegmentType = SegmentTypeEnum.None Then
                Return ""
            End If
            Return GaldeLio.Common6.EnumFunctions.GetEnumDescription(_MediaSegmentType)
        End Get
    End Property

    ''' <summary>
    ''' Left at Date.MinValue until the first Playing status. _State_StatusChangeEvent uses that
    ''' default to detect the first play.
    ''' </summary>
    Protected _FirstPlayStartDate As Date
    ''' <summary>
    ''' The date/time when player first had its Status set to 'PLaying'
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember>
    Public Property FirstPlayStartDate As Date
        Get
            Return _FirstPlayStartDate
        End Get
        Protected Friend Set(value As Date)
            If Not _FirstPlayStartDate.Equals(value) Then
                _FirstPlayStartDate = value
                NotifyPropertyChanged("FirstPlayStartDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored and notified here; nothing in this class sets it.
    ''' </summary>
    Private _HasEverBeenOnAir As Boolean
    ''' <summary>
    ''' True if this player has ever been on air (according to PlaylistDeviceStart enum, Elapsed, Milestone or Extro Triggered)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember>
    Public Property HasEverBeenOnAir As Boolean
        Get
            Return _HasEverBeenOnAir
        End Get
        Set(value As Boolean)
            If Not _HasEverBeenOnAir.Equals(value) Then
                _HasEverBeenOnAir = value
                NotifyPropertyChanged("HasEverBeenOnAir")
            End If
        End Set
    End Property

    ''' <summary>
    ''' If True play in preview mode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataMember>
    Public Overridable Property PreviewMode As Boolean
        Get
            Return _PreviewMode
        End Get
        Set(value As Boolean)
            ' Works as preview-then-commit. The request is first offered to PreviewActionEvent
            ' listeners, and any of them can set Handled to block the change. The value is sent as
            ' CInt(value), so listeners see -1 for True and 0 for False.
            If Not _PreviewMode.Equals(value) Then
                Dim aState As PlayerEventArgs = PlayerEventArgs.GetFromState(PlayerEventArgs.ActionEnum.PreviewModeChange, _State)
                aState.NewValue = CInt(value)
                TriggerPreviewActionEvent(Me, aState)
                ' Handled is set to True before ActionEvent is raised, which marks the change as
                ' already applied for ActionEvent listeners.
                If Not aState.Handled Then
                    _PreviewMode = value
                    NotifyPropertyChanged("PreviewMode")
                    aState.Handled = True
                    TriggerActionEvent(Me, aState)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' True to enter Preview mode
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember>
    Private _RequestPreviewMode As Boolean
    ''' <summary>
    ''' Only a stored, notified flag; setting it does not change PreviewMode or raise the
    ''' preview/action events.
    ''' </summary>
    Public Property RequestPreviewMode As Boolean
        Get
            Return _RequestPreviewMode
        End Get
        Set(value As Boolean)
            If Not _RequestPreviewMode.Equals(value) Then
                _RequestPreviewMode = value
                NotifyPropertyChanged("RequestPreviewMode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True if multiple MediaItems are cued onto this player
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember>
    Public Property ListMode As Boolean
        Get
            Return _ListMode
        End Get
        Protected Friend Set(value As Boolean)
            If Not _ListMode.Equals(value) Then
                _ListMode = value
                NotifyPropertyChanged("ListMode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default ducking factor of 0.75. It is only stored and notified here; applying it is left to
    ''' the PlayerIsDucked implementation.
    ''' </summary>
    Private _DuckedVolumeScaleFactor As Double = 0.75
    <DataMember>
    Public Property DuckedVolumeScaleFactor As Double
        Get
            Return _DuckedVolumeScaleFactor
        End Get
        Set(value As Double)
            If Not _DuckedVolumeScaleFactor.Equals(value) Then
                _DuckedVolumeScaleFactor = value
                NotifyPropertyChanged("DuckedVolumeScaleFactor")
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    <DataMember>
    Public Property IsFadeOutClosing As Boolean
        Get
            Return _IsFadeOutClosing
        End Get
        Protected Friend Set(value As Boolean)
            ' FadingOutEvent fires after the property notification and only on a real change, so
            ' listeners never see two events in a row with the same value.
            If Not _IsFadeOutClosing.Equals(value) Then
                _IsFadeOutClosing = value
                NotifyPropertyChanged("IsFadeOutClosing")
                RaiseEvent FadingOutEvent(Me, value)
            End If
        End Set
    End Property
    Public Event FadingOutEvent(sender As MediaPlayerBase, fadingOut As Boolean)

    <DataMember>
    Public Property IsFadeOutClosingNotified As Boolean
        Get
            Return _IsFadeOutClosingNotified
        End Get
        Protected Friend Set(value As Boolean)
            ' Like IsFadeOutClosing, this raises its own event only on a real change, after
            ' PropertyChanged.
            If Not _IsFadeOutClosingNotified.Equals(value) Then
                _IsFadeOutClosingNotified = value
                NotifyPropertyChanged("IsFadeOutClosingNotified")
                RaiseEvent FadingOutNotificationEvent(Me, value)
            End If
        End Set
    End Property
    Public Event FadingOutNotificationEvent(sender As MediaPlayerBase, notified As Boolean)

    <DataMember>
    Public Property FadingOutNotifyLevel As Single
        Get
            Return _FadingOutNotifyLevel
        End Get
        Set(value As Single)
            ' Only stored and notified; derived players decide when the fade reaches this level.
            If Not _FadingOutNotifyLevel.Equals(value) Then
                _FadingOutNotifyLevel = value
                NotifyPropertyChanged("FadingOutNotifyLevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' VB only allows RaiseEvent inside the declaring class, so these protected Trigger* wrappers
    ''' are how derived players raise the volume events.
    ''' </summary>
    Public Event CurrentVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
    Protected Sub TriggerCurrentVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
        RaiseEvent CurrentVolumeChangedEvent(sender, newVolume)
    End Sub

    Public Event DefaultVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
    Protected Sub TriggerDefaultVolumeChangedEvent(sender As MediaPlayerBase, newVolume As Single)
        RaiseEvent DefaultVolumeChangedEvent(sender, newVolume)
    End Sub

    Public Event VolumeChangedNotificationEvent(sender As MediaPlayerBase, e As VolumeNotifyEventArgs)
    Protected Sub TriggerVolumeChangedNotificationEvent(sender As MediaPlayerBase, e As VolumeNotifyEventArgs)
        RaiseEvent VolumeChangedNotificationEvent(sender, e)
    End Sub

    Private _CurrentLevels As LevelsStructure
    Public Property CurrentLevels As LevelsStructure
        Get
            Return _CurrentLevels
        End Get
        Protected Set(value As LevelsStructure)
            ' The setter is Protected, so only derived players publish levels.
            ' CurrentLevelsChanged carries the new structure and fires only when
            ' LevelsStructure.Equals reports a difference.
            If Not _CurrentLevels.Equals(value) Then
                _CurrentLevels = value
                NotifyPropertyChanged("CurrentLevels")
                RaiseEvent CurrentLevelsChanged(Me, _CurrentLevels)
            End If
        End Set
    End Property
    Public Event CurrentLevelsChanged(sender As MediaPlayerBase, levels As LevelsStructure)

    Public Event ReportedPositionChangedEvent(sender As MediaPlayerBase, e As PositionChangedEventArgs)
    Public Event ActualPositionChangedEvent(sender As MediaPlayerBase, e As PositionChangedEventArgs)
    Public Event PositionChangedEvent(sender As MediaPlayerBase, senderState As MediaPlayerState)
    Public Event PositionNotificationEvent(sender As MediaPlayerBase, e As PositionNotifyEventArgs)
    Protected Sub TriggerPositionNotificationEvent(sender As MediaPlayerBase, e As PositionNotifyEventArgs)
        ' Turns a position notification into a PositionNotification action. The notification's
        ' Reference goes in the value slot and its UserData in NewValue2. sender.State must not be
        ' Nothing, because its MediaItem and PlayMode are read here.
        Dim argsForState As PlayerEventArgs = New PlayerEventArgs(PlayerEventArgs.ActionEnum.PositionNotification,
                                                                  e.Notification.Reference, sender.State.MediaItem,
                                                                  sender.State.PlayMode,
                                                                  PlayerEventArgs.ActionSourceEnum.System) With
            {
                .NewValue2 = e.Notification.UserData
            }
        With argsForState
            If .LogReference.Equals(0) Then
                .LogReference = LogReference
            End If
            If String.IsNullOrWhiteSpace(.ExtSchedulerReference) Then
                .ExtSchedulerReference = ExtSchedulerReference
            End If
            .PlayMediaSource = PlayMediaSource
        End With
        ' ActionEvent listeners are told first, then the raw PositionNotificationEvent is raised
        ' with the original arguments.
        TriggerActionEvent(Me, argsForState)
        RaiseEvent PositionNotificationEvent(sender, e)
    End Sub

    ''' <summary>
    ''' True when a slow if is being executed (ie 1 or more seconds
    ''' </summary>
    ''' <remarks></remarks>
    Public IsSlowAsyncActionActive As Boolean

    <DataMember>
    Public Property State As MediaPlayerState
        Get
            Return _State
        End Get
        Set(value As MediaPlayerState)
            ' Assigning through this property also rewires the WithEvents handlers onto the new
            ' state. When no state is held, any value (even Nothing) is accepted and notified.
            If (_State Is Nothing) OrElse (Not _State.Equals(value)) Then
                _State = value
                NotifyPropertyChanged("State")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Matches an item by filename only when the current MediaId is -4 and both filenames are
    ''' non-empty. In that branch, a testMediaId or testLogReference of 0 acts as a wildcard, and
    ''' paths are compared case-insensitively. For example, with MediaId -4 and location "A.wav",
    ''' the call (0, 0, "a.WAV") returns True. The call (-4, 7, "a.wav") returns False when
    ''' _LogReference is 5.
    ''' </summary>
    Public Overloads Function IsSameMediaId(testMediaId As Integer,
                                            testLogReference As Integer,
                                            testFilename As String) As Boolean

        Dim currentMediaId As Integer = MediaId
        Dim currentMediaLocation As String = State?.MediaItem?.MediaLocation
        If (currentMediaId = -4) AndAlso (testFilename > "") AndAlso (currentMediaLocation > "") Then
            'Service Drop Out or Dummy Silence
            If (testMediaId = 0) Or (currentMediaId = testMediaId) Then
                If testLogReference.Equals(0) OrElse _LogReference.Equals(testLogReference) Then
                    If String.Equals(testFilename, currentMediaLocation, StringComparison.InvariantCultureIgnoreCase) Then
                        Return True
                    End If
                End If
            End If
            ' In the -4 branch, a mismatch returns False right away instead of falling back to the
            ' two-argument comparison.
            Return False
        Else
            ' All other cases use the two-argument overload inherited from the base class.
            Return IsSameMediaId(testMediaId, testLogReference)
        End If

    End Function
    ''' <summary>
    ''' Gets the current status of the MediaPlayer
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Status, not all states may cover all situations!</remarks>
    Public Overrides Function GetStatus() As StatusBaseEnum


        ' A player with no state reports Closed; otherwise the state's own Status is returned.
        If _State Is Nothing Then
            Return StatusBaseEnum.Closed
        End If
        Return _State.Status

    End Function

    Public Event CurrentSectionChangedEvent(sender As MediaPlayerBase, newSection As CurrentSectionEnum)

    ''' <summary>
    ''' The player-level event is raised first, then an ActionEvent whose value slot carries the new
    ''' section.
    ''' </summary>
    Private Sub _State_CurrentSectionChangedEvent(sender As MediaPlayerState, newSection As CurrentSectionEnum) Handles _State.CurrentSectionChangedEvent
        RaiseEvent CurrentSectionChangedEvent(Me, newSection)
        Dim aState As PlayerEventArgs = New PlayerEventArgs(PlayerEventArgs.ActionEnum.CurrentSectionChanged,
                                                            newSection, sender.MediaItem,
                                                            sender.PlayMode,
                                                            PlayerEventArgs.ActionSourceEnum.System)
        TriggerActionEvent(Me, aState) 'NOTE: Don;t know the source, not used anyhow

    End Sub

    Public Event ItemCuedEvent(sender As MediaPlayerBase, item As ItemCuedEventArgs)
    Protected Sub TriggerItemCuedEvent(item As ItemCuedEventArgs)
        RaiseEvent ItemCuedEvent(Me, item)
    End Sub

    Public Event MediaItemChangedEvent(sender As MediaPlayerBase, newMediaItem As MediaItem)

    Private Sub _State_MediaItemChangeEvent(sender As MediaPlayerState, newMediaItem As MediaItem) _
        Handles _State.MediaItemChangeEvent

        ' MediaId is read from State.MediaItem, so binding clients are told that it changed along
        ' with the item.
        RaiseEvent MediaItemChangedEvent(Me, newMediaItem)
        NotifyPropertyChanged("MediaId")

    End Sub
    ''' <summary>
    ''' Lets derived players raise the same item-change pair themselves. _State must be set, because
    ''' its MediaItem is passed to listeners.
    ''' </summary>
    Protected Sub TriggerMediaItemChangedEvent()
        RaiseEvent MediaItemChangedEvent(Me, _State.MediaItem)
        NotifyPropertyChanged("MediaId")
    End Sub

    Public Event ExtroOffsetChanged(sender As MediaPlayerBase, newExtroOffset As TimeSpan)
    Private Sub _State_ExtroOffsetChanged(sender As MediaPlayerState, newExtroOffset As TimeSpan) _
        Handles _State.ExtroOffsetChanged

        RaiseEvent ExtroOffsetChanged(Me, newExtroOffset)

    End Sub
    Private Sub _State_PositionChangedEvent(sender As MediaPlayerState) Handles _State.PositionChangedEvent

        ' Three events are raised in a fixed order: the state itself, then the actual
        ' played/remaining/percent values, then the reported ones. Each pair is read from the
        ' current State.
        RaiseEvent PositionChangedEvent(Me, _State)

        Dim aState As MediaPlayerState
        aState = Me.State
        RaiseEvent ActualPositionChangedEvent(Me, New PositionChangedEventArgs(aState.PlayedTimeActual,
                                                                               aState.RemainingTimeActual,
                                                                               aState.OverallPercentPlayedActual))
        RaiseEvent ReportedPositionChangedEvent(Me, New PositionChangedEventArgs(aState.PlayedTimeReported,
                                                                                 aState.RemainingTimeReported,
                                                                                 aState.OverallPercentPlayedReported))

    End Sub

    ''' <summary>
    ''' Derived players implement setup here; CheckCanProceed refuses operations until _Initialised
    ''' is True.
    ''' </summary>
    Public MustOverride Sub InitialisePlayer(newReference As Integer, settings As PlayerSettings,
                                             newPlayerType As MediaContentTypesEnum, newDefaultVolume As Single,
                                             myriadSmoothStreamSettings As MyriadSmoothStreamSettings)

    Public MustOverride Function TerminatePlayerAsync() As Task

    Public MustOverride Sub SetReportErrors(value As Boolean)

    Private Sub _State_StatusChangeEvent(sender As MediaPlayerState, newStatus As MediaPlayerState.StatusEnum) _
        Handles _State.StatusChangeEvent

        ' Only the first change to Playing counts. It stamps FirstPlayStartDate with local Now and
        ' then calls OnFirstPlay if one is assigned. Later Playing transitions find the date no
        ' longer at MinValue and do nothing.
        If (newStatus = MediaPlayerState.StatusEnum.Playing) _
            And (DateTime.Compare(_FirstPlayStartDate, Date.MinValue) = 0) Then
            FirstPlayStartDate = Now
            OnFirstPlay?.Invoke(Me, State.MediaItem)
        End If

    End Sub
    ''' <summary>
    ''' Returns the current MediaID of the MediaItem
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Use BaseClass Reference for smoothStream Playout Position etc</remarks>
    Public Overrides ReadOnly Property MediaId As Integer
        Get
            ' Returns 0 when there is no state or no item, so callers never need a null check.
            If _State Is Nothing OrElse _State.MediaItem Is Nothing Then
                Return 0
            End If
            Return _State.MediaItem.MediaId
        End Get
    End Property
    ''' <summary>
    ''' set to true to allow the cueing of List MediaLists
    ''' </summary>
    ''' <remarks></remarks>
    Public MustOverride ReadOnly Property ListHookMode As Boolean

    ''' <summary>
    ''' The jumpToLoopEnd flag is passed to the implementation, which reports success through the
    ''' returned Boolean.
    ''' </summary>
    Public MustOverride Function CompleteActiveLoopAsync(jumpToLoopEnd As Boolean) As Task(Of Boolean)
    ''' <summary>
    ''' Initial volume to use when starting player
    ''' </summary>
    ''' <remarks></remarks>

    <DataMember>
    Public MustOverride Property DefaultVolume As Single
    ''' <summary>
    ''' Backing store available to derived implementations of the abstract DefaultVolume property.
    ''' </summary>
    Protected _DefaultVolume As Single
    ''' <summary>
    ''' Current output volume
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember>
    Public MustOverride Property CurrentVolume As Single
    ''' <summary>
    ''' If true then the mute property has been applied
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember>
    Public MustOverride Property PlayerIsMuted As Boolean

    ''' <summary>
    ''' If true then changes the existing volume by reducing it to 75% of existing volume.  Once ducked, setting again has no effect
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember>
    Public MustOverride Property PlayerIsDucked As Boolean

    ''' <summary>
    ''' Mute and unmute take a fade duration, and each reports success through the returned Boolean.
    ''' </summary>
    Public MustOverride Function MuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)
    Public MustOverride Function UnMuteOutputAsync(fadeDuration As TimeSpan) As Task(Of Boolean)

    ''' <summary>
    ''' Volume changes are keyed by VolumeChangeReasonEnum, which is also the key
    ''' RemoveVolumeChangeAsync uses to remove them.
    ''' </summary>
    Public MustOverride Function AddOrUpdateVolumeChangeAsync(change As VolumeChange) As Task(Of Boolean)
    Public MustOverride Function RemoveVolumeChangeAsync(
        changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of Boolean)
    Public MustOverride Function GetVolumeChangeReferencesAsync() As Task(Of List(Of Integer))
    Public MustOverride Function GetVolumeChangesAsync() As Task(Of List(Of VolumeChange))

    'Fade Actions
    Public MustOverride Function FadeAsync(startTime As TimeSpan, duration As TimeSpan, notifyVolume As Single,
                                           changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
                                           As Task(Of Boolean)
    Public MustOverride Function FadeToAsync(startTime As TimeSpan, duration As TimeSpan, toVolume As Single,
                                             changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
                                             As Task(Of Boolean)

    'Position Notification Actions
    Public MustOverride Function AddPositionNotificationAsync(position As AudioPlayer.PositionNotification) _
                                                              As Task(Of Boolean)
    Public MustOverride Function RemovePositionNotificationAsync(notifyReference As Long,
                                                                 userData As Long) As Task(Of Boolean)

    ''' <summary>
    ''' Also called by _State_SegmentEndReached with the default System source.
    ''' </summary>
    Public MustOverride Function CloseAsync(
        Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) _
        As Task(Of Boolean)

    Public MustOverride Function CueItemAsync(newMediaItem As MediaItem, Optional params As ItemParams = Nothing) _
        As Task(Of Boolean)
    Public MustOverride Function ReCueAsync(
        Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) _
        As Task(Of Boolean)

    ''' <summary>
    ''' PlayPauseAsync calls PlayAsync and PauseAsync, so their results become its result.
    ''' </summary>
    Public MustOverride Function PlayItemAsync(newMediaItem As MediaItem, Optional params As ItemParams = Nothing) _
        As Task(Of Boolean)

    Public MustOverride Function PlayAsync(
        Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) _
        As Task(Of Boolean)

    Public MustOverride Function PauseAsync(
        Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) _
        As Task(Of Boolean)
    ''' <summary>
    ''' Loads the relevant segment of the item at the normal start point for the item at the default audio level
    ''' </summary>
    ''' <returns>True</returns>
    ''' <remarks></remarks>
    Public MustOverride Function CueItemSegmentAsync(newMediaItem As MediaItem, segment As MediaTiming,
                                                     segmentType As MediaPlayerState.SegmentTypeEnum,
                                                     Optional params As ItemParams = Nothing) As Task(Of Boolean)

    ''' <summary>
    ''' Commences playback of the item at the normal start point for the item at the default audio level of segment (start) point of the item
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function PlayItemSegmentAsync(newMediaItem As MediaItem, segment As MediaTiming,
                                                      segmentType As MediaPlayerState.SegmentTypeEnum,
                                                      Optional params As ItemParams = Nothing) As Task(Of Boolean)

    ''' <summary>
    ''' Cue a list of MediaItems, playing the first and loading the subsequent items into the LOading setting
    ''' </summary>
    ''' <param name="mediaList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public MustOverride Function CueListAsync(mediaList As MediaList,
                                              Optional params As ItemParams = Nothing) As Task(Of Boolean)
    Public MustOverride Function ListClearItemsAsync() As Task

    Public MustOverride Function PlayNextListItemAsync(fadeOutPreviousDuration As TimeSpan) As Task(Of Boolean)

    ''' <summary>
    ''' Returns at the normal start point for the item at the default audio level
    ''' </summary>
    ''' <param name="newMediaItem"></param>
    ''' <returns></returns>
    ''' <remarks>If current item s not the speciified item, loads the specified item.  Seeks the normal start point - as temporarily overridden by the passed newPosition </remarks>
    Public MustOverride Function SeekItemAsync(newMediaItem As MediaItem, newPosition As TimeSpan,
                                               Optional params As ItemParams = Nothing) As Task(Of Boolean)
    Public MustOverride Function SeekActualPositionAsync(newPosition As TimeSpan,
                                                         Optional actionSource As PlayerEventArgs.ActionSourceEnum =
                                                             PlayerEventArgs.ActionSourceEnum.System) _
                                                         As Task(Of Boolean)
    Public MustOverride Function SeekActualPercentAsync(seekPercentage As Double,
                                                        Optional actionSource As PlayerEventArgs.ActionSourceEnum =
                                                            PlayerEventArgs.ActionSourceEnum.System) _
                                                        As Task(Of Boolean)
    Public MustOverride Function SeekPositionAsync(newPosition As TimeSpan,
                                                   Optional actionSource As PlayerEventArgs.ActionSourceEnum =
                                                       PlayerEventArgs.ActionSourceEnum.System) _
                                                   As Task(Of Boolean)
    Public MustOverride Function SeekPercentAsync(seekPercentage As Double,
                                                  Optional actionSource As PlayerEventArgs.ActionSourceEnum =
                                                      PlayerEventArgs.ActionSourceEnum.System) _
                                                  As Task(Of Boolean)

    ''' <summary>
    ''' Rejects the item if the player cannot proceed or the item is Nothing. SGL content skips all
    ''' file checks. Other content must be audio, must have a length, and must not have
    ''' ContentExists Unknown. Unchecked content is looked up on disk, and any other ContentExists
    ''' value passes without a disk check. For example, an audio item marked Unchecked whose file is
    ''' missing returns False and stays Unchecked.
    ''' </summary>
    Protected Function CheckCanProceed(testMediaItem As MediaItem) As Boolean
        If Not CheckCanProceed() Then Return False
        If testMediaItem Is Nothing Then Return False
        With testMediaItem
            If Not .ContentType = MediaContentTypesEnum.ContentTypeSGL Then
                If Not .EffectiveContentType = MediaContentTypesEnum.ContentTypeAudio Then Return False
                If Not .HasLength Then Return False
                Select Case .ContentExists
                    Case ContentExistsEnum.Unknown
                        Return False
                    Case ContentExistsEnum.Unchecked
                        Try
                            ' An exception from the file check, such as an invalid path, counts as
                            ' not found.
                            If Not IO.File.Exists(testMediaItem.MediaLocation) Then
                                Return False
                            End If
                            ' Records the successful check on the item, so later calls skip the
                            ' disk lookup.
                            .ContentExists = ContentExistsEnum.Confirmed
                        Catch e As Exception
                            Return False
                        End Try
                End Select
            End If
        End With
        Return True
    End Function

    Protected Function CheckCanProceed() As Boolean
        ' Reads _State.Status, so a state must be assigned before calling this. Locked blocks all
        ' guarded operations.
        Return _Initialised AndAlso Not (_State.Status = MediaPlayerState.StatusEnum.Locked)
    End Function

    ''' <summary>
    ''' Instructs the MediaEngine as to how to return to the AudioPlayer SmoothStreamMultimedia object
    ''' </summary>
    ''' <remarks></remarks>
    <DataContract>
    Public Class ItemParams
        ''' <summary>
        ''' Who is requesting the load or state change of the associated mediaItem(ie user or system)
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember(EmitDefaultValue:=False)>
        Public Property ActionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System

        ''' <summary>
        ''' Default volume when player is starterd - used only when the volume should be significantly different fromt he PlayerDEfault volume as voposed to potential to be modified by an ongoing Fade or locked volume change
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember>
        Public Property StartVolume As Single = -1.0!

        ''' <summary>
        ''' The required playback rate
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember>
        Public Property PlayRate As Single = 1.0!

        ''' <summary>
        ''' Whether to maintain pitch
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember>
        Public Property PreservePitch As Boolean = True

        ''' <summary>
        ''' Normally FilePlayer unless necssary to use the AutomationAudio - eg because the media player type uses Automation Audio control as teh default MySchedule (someone elses clients)
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember(EmitDefaultValue:=False)>
        Public Property PlayMediaSource As PlayMediaSourceEnum

        ''' <summary>
        ''' Log Reference available in case of emergency abort
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember(EmitDefaultValue:=False)>
        Public Property LogReference As Integer = 0

        ''' <summary>
        ''' With EmitDefaultValue False, this member is left out of serialised output while it is
        ''' Nothing.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        Public Property SchedulerReference As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only the two supplied members are set; StartVolume (-1), PlayRate (1), PreservePitch
        ''' (True) and LogReference (0) keep their initialisers.
        ''' </summary>
        Public Sub New(newActionSource As PlayerEventArgs.ActionSourceEnum,
                       newPlayMediaSource As PlayMediaSourceEnum)
            ActionSource = newActionSource
            PlayMediaSource = newPlayMediaSource
        End Sub

    End Class

    ''' <summary>
    ''' Declared Async Sub because it is an event handler. It skips the close when one is already in
    ''' progress and otherwise closes with the default System source.
    ''' </summary>
    Private Async Sub _State_SegmentEndReached(sender As MediaPlayerState,
                                                       playedTimeActual As TimeSpan) _
        Handles _State.SegmentEndReachedEvent
        If State.ClosingInProgress Then Exit Sub
        Await CloseAsync()
    End Sub

    ''' <summary>
    ''' Toggles playback. The current item must pass CheckCanProceed. Playing leads to a pause, and
    ''' any other status (for example Paused or Cued) leads to a play. The result is whatever the
    ''' called operation returns.
    ''' </summary>
    Public Async Function PlayPauseAsync(
                 Optional actionSource As PlayerEventArgs.ActionSourceEnum = PlayerEventArgs.ActionSourceEnum.System) _
                 As Task(Of Boolean)
        If Not CheckCanProceed(_State.MediaItem) Then Return False
        If _State.Status = MediaPlayerState.StatusEnum.Playing Then
            If Await PauseAsync(actionSource) Then
                Return True
            End If
            Return False
        End If
        If Await PlayAsync(actionSource) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Callback types the host assigns through the two public fields below.
    ''' </summary>
    Public Delegate Function ResolveMediaLocationDelegateAsync(sender As MediaPlayerBase, item As MediaItem) As Task
    Public Delegate Sub FirstPlayDelegate(sender As MediaPlayerBase, item As MediaItem)

    Public ResolveMediaLocationAsync As ResolveMediaLocationDelegateAsync
    ''' <summary>
    ''' Invoked from _State_StatusChangeEvent the first time the state becomes Playing, with the
    ''' current MediaItem; it is skipped when Nothing.
    ''' </summary>
    Public OnFirstPlay As FirstPlayDelegate

End Class
