' Hosts a compact strip of media player and recorder controls for one media engine, as a tile
' whose settings, engine, database and user are given by its host. StartTile, RestartTile and the
' engine's players-configuration event all rebuild the player and recorder view models from the
' engine, limited to the index ranges read by SetXml. StopTile disposes those models. The station
' shown follows LockToStationId while a lock is set. Commands and the mute handler do not act on
' the media themselves: they raise notification or preview events for the host, or unmute every
' engine player.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

Partial Public Class MiniMediaPlayersView
    Implements IViewTileEngine, IViewTileDatabase, IViewTileStation,
        IViewTileNotification, IViewTileMediaPreviewSource

#Region "Dependency Properties"

    ''' <summary>
    ''' Bound by the view's template. It stays Nothing until CreateViewModels runs with an engine
    ''' set, and StopTile returns it to Nothing.
    ''' </summary>
    Public Shared ReadOnly PlayersViewModelProperty As DependencyProperty =
        DependencyProperty.Register("PlayersViewModel", GetType(MediaPlayersViewModel), GetType(MiniMediaPlayersView), New PropertyMetadata(Nothing))

    Public Shared ReadOnly RecordersViewModelProperty As DependencyProperty =
        DependencyProperty.Register("RecordersViewModel", GetType(MediaRecordersViewModel), GetType(MiniMediaPlayersView), New PropertyMetadata(Nothing))

    ''' <summary>
    ''' The metadata default of 20 holds only until SetXml runs, which sets 25 when no settings or
    ''' no knobSize value are given.
    ''' </summary>
    Public Shared ReadOnly KnobSizeProperty As DependencyProperty =
        DependencyProperty.Register("KnobSize", GetType(Double), GetType(MiniMediaPlayersView), New PropertyMetadata(20.0))

    Public Shared ReadOnly RidgeThicknessProperty As DependencyProperty =
        DependencyProperty.Register("RidgeThickness", GetType(Double), GetType(MiniMediaPlayersView), New PropertyMetadata(1.0))

#End Region

#Region "Constructor"

    Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Standard IViewTile Support"

#Region "ViewHost Provided Properties - IAppGlobalSharedData"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements IViewTile.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the standard tile properties. The dependency properties below use
    ''' WPF's own change notification instead.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return False
        End Get
    End Property

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

    ''' <summary>
    ''' Raises PropertyChanged only when the new user differs from the stored one, by Equals.
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property
    Private _CurrentUser As MyriadUser

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut

    End Sub

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return MyriadMediaEngineCore6.My.Resources.MediaEngineResources.PlayersText
        End Get
    End Property

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    ''' <summary>
    ''' Created with the view itself, so MetricsWatcher never returns Nothing.
    ''' </summary>
    Private ReadOnly _MetricsWatcher As ViewWatcher = New ViewWatcher(Me)

#End Region

#Region "Media Engine and Media Lists"

    ''' <summary>
    ''' WithEvents, so assigning a new engine moves the ActionEvent and configuration handlers below
    ''' onto that engine.
    ''' </summary>
    Private WithEvents _MediaEngine As MediaEngine
    ''' <summary>
    ''' Setting the engine does not build view models by itself. They appear on the next StartTile,
    ''' RestartTile or engine configuration update.
    ''' </summary>
    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
        Get
            Return _MediaEngine
        End Get
        Set(Value As MediaEngine)
            If _MediaEngine Is Nothing OrElse Not _MediaEngine.Equals(Value) Then
                _MediaEngine = Value
                NotifyPropertyChanged(NameOf(MediaEngine))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The engine's player set has changed, so the view models are rebuilt to match it.
    ''' </summary>
    Private Sub _MediaEngine_EngineMediaPlayersConfigurationUpdatedEvent(sender As MediaEngine, e As System.EventArgs) Handles _MediaEngine.EngineMediaPlayersConfigurationUpdatedEvent
        CreateViewModels()
    End Sub

    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList

#End Region

#Region "Lock to Station"

    ''' <summary>
    ''' A negative value means the tile follows StationId freely. Zero or more pins the tile to that
    ''' station.
    ''' </summary>
    Private _LockToStationId As Integer = -1
    ''' <summary>
    ''' A lock of zero or more is pushed into StationId, so listeners also get a StationId change.
    ''' Setting -1 leaves _StationId as it was, and that older value reappears.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(Value As Integer)
            If Not _LockToStationId.Equals(Value) Then
                _LockToStationId = Value
                If _LockToStationId >= 0 Then
                    StationId = _LockToStationId
                End If

                NotifyPropertyChanged(NameOf(LockToStationId))
            End If
        End Set
    End Property

    Private _StationId As Integer = -1
    ''' <summary>
    ''' The getter prefers the lock. For example, with lock 3 and the database set, setting 5 stores
    ''' 3. With no database, 5 is stored, but the getter still returns 3 until the lock is cleared
    ''' to -1, after which it returns 5.
    ''' </summary>
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            If _LockToStationId < 0 Then
                Return _StationId
            Else
                Return _LockToStationId
            End If
        End Get
        Set(Value As Integer)
            If MyriadDatabase IsNot Nothing AndAlso _LockToStationId >= 0 Then
                Value = _LockToStationId
            End If

            If Not _StationId.Equals(Value) Then
                _StationId = Value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Private _AttributesStationId As Integer
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

#End Region

    Public Event SendEventNotification(sender As IViewTileNotification, eventStructure As EventNotificationStructure) Implements IViewTileNotification.SendEventNotification

    Private WithEvents _EventSubscriber As New EventSubscriber
    Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
        Get
            Return _EventSubscriber
        End Get
    End Property

    ''' <summary>
    ''' Builds the view models. The engine must already be set, or CreateViewModels returns without
    ''' doing anything.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile

        CreateViewModels()
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile

        CreateViewModels()
    End Sub

    ''' <summary>
    ''' Disposes and clears both view models, so the bound controls lose their data until the tile
    ''' is started again.
    ''' </summary>
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile

        If PlayersViewModel IsNot Nothing Then
            PlayersViewModel.Dispose()
            PlayersViewModel = Nothing
        End If

        If RecordersViewModel IsNot Nothing Then
            RecordersViewModel.Dispose()
            RecordersViewModel = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Index bounds into the engine's player and recorder lists, counting from 1. Zero or less
    ''' means unset: the first bound then becomes 1, and the last becomes the count.
    ''' </summary>
    Private _FirstPlayerIndex As Integer = -1
    Private _LastPlayerIndex As Integer = -1
    Private _ShowPlayers As Boolean = True
    Private _FirstRecorderIndex As Integer = -1
    Private _LastRecorderIndex As Integer = -1
    Private _ShowRecorders As Boolean = True

    Private _Orientation As Orientation = Orientation.Horizontal

    ''' <summary>
    ''' Only stores settings. New index ranges take effect at the next CreateViewModels call.
    ''' LockToStationId is set first so that StationId follows the lock. The method returns True in
    ''' every case.
    ''' </summary>
    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean _
        Implements IViewTile.SetXml

        ' With no settings element, every value goes back to its default, including KnobSize 25
        ' rather than the dependency property's 20.
        If x Is Nothing Then
            LockToStationId = -1

            _FirstPlayerIndex = -1
            _LastPlayerIndex = -1
            _FirstRecorderIndex = -1
            _LastRecorderIndex = -1

            ShowPlayers = True
            ShowRecorders = True

            LockToStationId = -1

            KnobSize = 25
            RidgeThickness = 1
            Orientation = Orientation.Horizontal
        Else
            LockToStationId = ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)

            ShowPlayers = ReadXmlValue(Of Boolean)(x, "showPlayers", True)
            _FirstPlayerIndex = ReadXmlValue(Of Integer)(x, "firstPlayerIndex", -1)
            _LastPlayerIndex = ReadXmlValue(Of Integer)(x, "lastPlayerIndex", -1)

            ShowRecorders = ReadXmlValue(Of Boolean)(x, "showRecorders", True)
            _FirstRecorderIndex = ReadXmlValue(Of Integer)(x, "firstRecorderIndex", -1)
            _LastRecorderIndex = ReadXmlValue(Of Integer)(x, "lastRecorderIndex", -1)

            KnobSize = ReadXmlValue(Of Double)(x, "knobSize", 25)
            RidgeThickness = ReadXmlValue(Of Double)(x, "ridgeThickness", 1)
            Orientation = ReadXmlValue(Of Orientation)(x, "orientation", Orientation.Horizontal)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Indices of zero or less are left out. Reading them back yields -1, which CreateViewModels
    ''' treats the same as 0, so the round trip keeps the behaviour. Orientation is written as the
    ''' enum name.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Dim x As XElement = <miniMediaPlayersViewSettings>
                                <%= ToXElement(LockToStationId, "lockToStationId") %>
                                <%= ToXElement(_ShowPlayers, "showPlayers") %>
                                <%= If(_FirstPlayerIndex <= 0, Nothing, ToXElement(_FirstPlayerIndex, "firstPlayerIndex")) %>
                                <%= If(_LastPlayerIndex <= 0, Nothing, ToXElement(_LastPlayerIndex, "lastPlayerIndex")) %>
                                <%= ToXElement(_ShowRecorders, "showRecorders") %>
                                <%= If(_FirstRecorderIndex <= 0, Nothing, ToXElement(_FirstRecorderIndex, "firstRecorderIndex")) %>
                                <%= If(_LastRecorderIndex <= 0, Nothing, ToXElement(_LastRecorderIndex, "lastRecorderIndex")) %>
                                <%= ToXElement(KnobSize, "knobSize") %>
                                <%= ToXElement(RidgeThickness, "ridgeThickness") %>
                                <orientation><%= _Orientation.ToString() %></orientation>
                            </miniMediaPlayersViewSettings>

        Return x
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Plain property with change notification; it is not a dependency property like KnobSize.
    ''' </summary>
    <ViewTileLayoutSetting()>
    Public Property ShowPlayers As Boolean
        Get
            Return _ShowPlayers
        End Get
        Set(value As Boolean)
            If Not _ShowPlayers.Equals(value) Then
                _ShowPlayers = value
                NotifyPropertyChanged(NameOf(ShowPlayers))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting()>
    Public Property ShowRecorders As Boolean
        Get
            Return _ShowRecorders
        End Get
        Set(value As Boolean)
            If Not _ShowRecorders.Equals(value) Then
                _ShowRecorders = value
                NotifyPropertyChanged(NameOf(ShowRecorders))
            End If
        End Set
    End Property

#End Region

#Region "Create View Models"

    ''' <summary>
    ''' Rebuilds both lists from the engine. It runs through DispatchService.Invoke because it sets
    ''' PlayersViewModel and RecordersViewModel, which are dependency properties tied to the view's
    ''' thread.
    ''' </summary>
    Private Sub CreateViewModels()
        If _MediaEngine Is Nothing Then Return

        DispatchService.Invoke(
            Sub()
                ' Disposes the previous models before replacing them.
                If PlayersViewModel IsNot Nothing Then
                    PlayersViewModel.Dispose()
                    PlayersViewModel = Nothing
                End If

                If RecordersViewModel IsNot Nothing Then
                    RecordersViewModel.Dispose()
                    RecordersViewModel = Nothing
                End If

                With _MediaEngine
                    Dim firstIndex As Integer = _FirstPlayerIndex
                    Dim lastIndex As Integer = _LastPlayerIndex
                    With .MediaPlayers
                        ' Worked example with 4 players: unset bounds (-1, -1) give first 1 and
                        ' last Max(4, 1) = 4, so players 1 to 4 are added. First 3 with last unset
                        ' gives 3 to Max(4, 3) = 4.
                        If firstIndex <= 0 Then
                            firstIndex = 1
                        End If

                        If lastIndex <= 0 Then
                            lastIndex = Max(.NumberPlayers, firstIndex)
                        End If

                        Dim vm As New MediaPlayersViewModel

                        ' With no players, the loop is skipped, but an empty model is still
                        ' assigned, so bindings see an empty list rather than Nothing.
                        If .NumberPlayers > 0 Then
                            Dim vmPlayer As MediaPlayerViewModel
                            ' Both bounds go through ToRange against 1 and the player count before
                            ' indexing Players, whose keys start at 1 here.
                            For i As Integer = ToRange(firstIndex, 1, .NumberPlayers) To ToRange(lastIndex, 1, .NumberPlayers)
                                vmPlayer = New MediaPlayerViewModel(.Players.Item(i), MyriadDatabase)
                                vm.Players.Add(vmPlayer)
                            Next
                        End If

                        PlayersViewModel = vm
                    End With

                    ' Recorders follow the same rules as players, but their count is
                    ' Devices.Count.
                    firstIndex = _FirstRecorderIndex
                    lastIndex = _LastRecorderIndex
                    With .MediaRecorders
                        If firstIndex <= 0 Then
                            firstIndex = 1
                        End If

                        If lastIndex <= 0 Then
                            lastIndex = Max(.Devices.Count, firstIndex)
                        End If

                        Dim vm As New MediaRecordersViewModel

                        If .Devices.Count > 0 Then
                            Dim vmRecorder As MediaRecorderViewModel
                            For i As Integer = ToRange(firstIndex, 1, .Devices.Count) To ToRange(lastIndex, 1, .Devices.Count)
                                vmRecorder = New MediaRecorderViewModel(.Devices.Item(i), MyriadDatabase)
                                vm.Recorders.Add(vmRecorder)
                            Next
                        End If

                        RecordersViewModel = vm
                    End With
                End With
            End Sub
        )
    End Sub

    Public Property PlayersViewModel As MediaPlayersViewModel
        Get
            ' GetValue returns Object, which is converted implicitly to the property type.
            Return GetValue(PlayersViewModelProperty)
        End Get
        Set(value As MediaPlayersViewModel)
            SetValue(PlayersViewModelProperty, value)
        End Set
    End Property

    Public Property RecordersViewModel As MediaRecordersViewModel
        Get
            Return GetValue(RecordersViewModelProperty)
        End Get
        Set(value As MediaRecordersViewModel)
            SetValue(RecordersViewModelProperty, value)
        End Set
    End Property

#End Region

#Region "Properties"

    <ViewTileLayoutSetting()>
    Public Property Orientation As Orientation
        Get
            Return _Orientation
        End Get
        Set(value As Orientation)
            If Not _Orientation.Equals(value) Then
                _Orientation = value
                NotifyPropertyChanged(NameOf(Orientation))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dependency property so the template can bind knob size directly. Its value is saved and
    ''' restored by GetXml and SetXml.
    ''' </summary>
    <ViewTileLayoutSetting()>
    Public Property KnobSize As Double
        Get
            Return CDbl(GetValue(KnobSizeProperty))
        End Get
        Set(value As Double)
            SetValue(KnobSizeProperty, value)
        End Set
    End Property

    Public Property RidgeThickness As Double
        Get
            Return CDbl(GetValue(RidgeThicknessProperty))
        End Get
        Set(value As Double)
            SetValue(RidgeThicknessProperty, value)
        End Set
    End Property

#End Region

#Region "RequestJumpToMediaItem Command"

    ''' <summary>
    ''' Its parameter is expected to be a MiniMediaPlayerView control, unlike the preview command,
    ''' which takes a MediaPlayerViewModel.
    ''' </summary>
    Public ReadOnly Property RequestJumpToMediaItemCommand As DelegateCommand(Of Object) = New DelegateCommand(Of Object)(AddressOf ExecuteRequestJumpToMediaItem, AddressOf CanExecuteRequestJumpToMediaItem)

    ''' <summary>
    ''' False for Nothing, for any other type, for a view without a player, or for a player whose
    ''' MediaId is 0.
    ''' </summary>
    Private Function CanExecuteRequestJumpToMediaItem(item As Object) As Boolean
        If item Is Nothing Then Return False

        Dim miniPlayerView As MiniMediaPlayerView = TryCast(item, MiniMediaPlayerView)
        If miniPlayerView?.MediaPlayer Is Nothing Then Return False

        Return miniPlayerView.MediaPlayer.MediaId <> 0
    End Function


    Private Sub ExecuteRequestJumpToMediaItem(item As Object)
        ' Rechecked because a command can be executed without the UI having queried CanExecute
        ' first.
        If Not CanExecuteRequestJumpToMediaItem(item) Then Return

        Dim mediaId As Integer = 0

        Dim miniPlayerView As MiniMediaPlayerView = TryCast(item, MiniMediaPlayerView)
        If miniPlayerView?.MediaPlayer IsNot Nothing Then
            mediaId = miniPlayerView.MediaPlayer.MediaId
            If mediaId = 0 Then Return

            ' Sends the lock-aware StationId with the media id, so the host can jump to that item
            ' on the right station.
            RaiseEvent SendEventNotification(Me, New EventNotificationStructure(EventNotificationStructure.SourceEnum.MediaEngine, New JumpToMediaIdRequestNotificationMessage(mediaId, StationId)))
        End If

    End Sub

#End Region

#Region "OpenMediaItemInPreviwPlayer Command"
    Public ReadOnly Property OpenMediaItemInPreviewPlayerCommand As DelegateCommand(Of Object) = New DelegateCommand(Of Object)(AddressOf OpenMediaItemInPreviewPlayer, AddressOf CanOpenMediaItemInPreviewPlayer)


    ''' <summary>
    ''' Same rules as CanExecuteRequestJumpToMediaItem, but applied to a MediaPlayerViewModel.
    ''' </summary>
    Private Function CanOpenMediaItemInPreviewPlayer(item As Object) As Boolean
        If item Is Nothing Then Return False

        Dim miniPlayerView As MediaPlayerViewModel = TryCast(item, MediaPlayerViewModel)
        If miniPlayerView?.MediaPlayer Is Nothing Then Return False

        Return miniPlayerView.MediaPlayer.MediaId <> 0
    End Function


    Private Sub OpenMediaItemInPreviewPlayer(item As Object)
        If Not CanOpenMediaItemInPreviewPlayer(item) Then Return

        Dim mediaId As Integer = 0

        Dim miniPlayerView As MediaPlayerViewModel = TryCast(item, MediaPlayerViewModel)
        If miniPlayerView?.MediaPlayer IsNot Nothing Then
            mediaId = miniPlayerView.MediaPlayer.MediaId
            If mediaId = 0 Then Return

            ' Hands the station and media id to whoever handles PreviewMediaItem. Nothing is
            ' played here.
            RaiseEvent PreviewMediaItem(Me, New IViewTileMediaPreviewSource.PreviewMediaItemEventArgs(StationId, mediaId))

        End If

    End Sub

#End Region

#Region "Media Player Monitoring"

    ''' <summary>
    ''' When a preview finishes loading or a preview loop starts, the preview command re-queries
    ''' CanExecute so bound buttons update their enabled state.
    ''' </summary>
    Private Sub _MediaEngine_ActionEvent(sender As MediaEngine, player As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs) Handles _MediaEngine.ActionEvent
        Select Case e.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.MediaItemPreviewLoadComplete,
                MediaPlayerState.PlayerEventArgs.ActionEnum.StartPreviewLoop

                OpenMediaItemInPreviewPlayerCommand.RaiseCanExecuteChanged()
        End Select
    End Sub

#End Region

#Region "Preview Media Item"

    Public Event PreviewMediaItem As IViewTileMediaPreviewSource.PreviewMediaItemEventHandler Implements IViewTileMediaPreviewSource.PreviewMediaItem

#End Region

    ''' <summary>
    ''' MuteButtonClicked is a plain event of a type of this assembly, which the view's item template
    ''' can't join, so each player view of the list is joined to its handler here once it loads.
    ''' </summary>
    Private Sub PlayerView_Loaded(sender As Object, e As RoutedEventArgs)
        ' Loaded can fire again each time the panel re-enters the visual tree. Removing the
        ' handler first keeps each player view attached to it once.
        For Each playerView As MiniMediaPlayerView In DirectCast(sender, Panel).Children.OfType(Of MiniMediaPlayerView)()
            RemoveHandler playerView.MuteButtonClicked, AddressOf PlayerView_OnMuteButtonClicked
            AddHandler playerView.MuteButtonClicked, AddressOf PlayerView_OnMuteButtonClicked
        Next
    End Sub

    Private Sub PlayerView_OnMuteButtonClicked(sender As Object, e As RoutedEventArgs)
        ' If the engine or any part of the chain is Nothing, the condition is Nothing, which If
        ' treats as False, so nothing happens.
        If _MediaEngine?.MediaPlayers?.Players?.Values?.HasItems Then
            ' Whichever player's mute button was clicked, every player of the engine gets
            ' UnMuteOutputAsync. The returned calls are not awaited.
            For Each pl In _MediaEngine.MediaPlayers.Players.Values
                pl.UnMuteOutputAsync(TimeSpan.Zero)
            Next
        End If
    End Sub

End Class
