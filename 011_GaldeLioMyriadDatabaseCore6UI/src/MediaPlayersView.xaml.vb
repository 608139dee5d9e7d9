' A layout tile that shows the players and recorders of a MediaEngine and keeps its display
' options in the layout XML. SetXml loads the options into notifying properties and GetXml writes
' them back. CreateViewModels reads the stored player range and rebuilds PlayersViewModel and
' RecordersViewModel from the engine; it runs on StartTile, on RestartTile and whenever the engine
' reports a changed player configuration, so editing the range alone rebuilds nothing. Two
' commands take a player view or player view model as their parameter: one sends a
' jump-to-media-item notification, the other raises PreviewMediaItem. Both are re-queried when the
' players view model is replaced or a player changes its active media. A station lock value can
' override the station this tile reports.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Ribbon
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Prism.Commands
Imports System.Windows.Media

Public Class MediaPlayersView
    Implements IViewTileEngine,
               IViewTileDatabase,
               IViewTileStation,
               IViewTileNotification,
               IViewTileMediaPreviewSource
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Dependency property wrapper whose registered default is 25.0; SetXml puts 25 back when it is
    ''' given no XML, so a reset tile matches a newly created one.
    ''' </summary>
    <ViewTileLayoutSetting>
    Property KnobSize As Double
        Get
            Return GetValue(KnobSizeProperty)
        End Get
        Set(value As Double)
            SetValue(KnobSizeProperty, value)
        End Set
    End Property

    Public Shared ReadOnly KnobSizeProperty As DependencyProperty =
                               DependencyProperty.Register(
                                     "KnobSize",
                                     GetType(Double),
                                     GetType(MediaPlayersView),
                                     New PropertyMetadata(25.0)
                               )

    ''' <summary>
    ''' Registered default is 1.0. GetXml and SetXml save and load it with the layout, even though
    ''' it lacks the ViewTileLayoutSetting attribute that KnobSize carries.
    ''' </summary>
    Property RidgeThickness As Double
        Get
            Return GetValue(RidgeThicknessProperty)
        End Get
        Set(value As Double)
            SetValue(RidgeThicknessProperty, value)
        End Set
    End Property

    Public Shared ReadOnly RidgeThicknessProperty As DependencyProperty =
                               DependencyProperty.Register(
                                     "RidgeThickness",
                                     GetType(Double),
                                     GetType(MediaPlayersView),
                                     New PropertyMetadata(1.0)
                               )

#Region "Implementation of INotifyPropertyChanged"

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Each plain property setter below calls this only after its backing field has actually
    ''' changed, so listeners get one event per real change.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region ' Implementation of INotifyPropertyChanged

#Region "Implementation of IViewTileRibbon"

    ''' <summary>
    ''' The tile never offers a ribbon, so IsRibbonMinimised is only stored and read back.
    ''' </summary>
    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return False
        End Get
    End Property

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

#End Region ' Implementation of IViewTileRibbon

#Region "Implementation of IViewTileDatabase"

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    ''' <summary>
    ''' Passed to each player and recorder view model at rebuild time. The StationId setter also
    ''' checks it before applying the station lock.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase

#End Region ' Implementation of IViewTileDatabase

#Region "Implementation of IViewTileGeneral"

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

    ''' <summary>
    ''' Notifies only on a real change, judged with MyriadUser.Equals. While no user is held yet,
    ''' any assignment is stored and notified, Nothing included.
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse
               Not _CurrentUser.Equals(value) Then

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
            Return My.Resources.MediaEngineResources.PlayersText
        End Get
    End Property

#End Region ' Implementation of IViewTileGeneral

#Region "Implementation of IViewTileMetrics"

    ''' <summary>
    ''' Created once with the instance and tied to this view; the property is read-only, so the
    ''' watcher is never replaced.
    ''' </summary>
    Public ReadOnly Property MetricsWatcher As Metrics.ViewWatcher = New Metrics.ViewWatcher(Me) Implements IViewTile.MetricsWatcher

#End Region ' Implementation of IViewTileMetrics

#Region "Implementation of IViewtileMediaEngine"

    ''' <summary>
    ''' Setting this only swaps the WithEvents field, which moves the configuration-updated and
    ''' ActionEvent handlers to the new engine. It builds no view models itself; that waits for
    ''' StartTile, RestartTile or the next configuration event.
    ''' </summary>
    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
        Get
            Return _MediaEngine
        End Get
        Set(value As MediaEngine)
            If _MediaEngine Is Nothing OrElse
               Not _MediaEngine.Equals(value) Then
                _MediaEngine = value

                NotifyPropertyChanged(NameOf(MediaEngine))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fires when the engine's player set changes. The rebuild disposes and replaces both view
    ''' models, so any player range edits made since the last rebuild also take effect here.
    ''' </summary>
    Private Sub _MediaEngine_EngineMediaPlayersConfigurationUpdatedEvent(sender As MediaEngine, ByVal e As EventArgs) Handles _MediaEngine.EngineMediaPlayersConfigurationUpdatedEvent
        'Create a new Players view model
        CreateViewModels()
    End Sub

    Private WithEvents _MediaEngine As MediaEngine

    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList

#End Region ' Implementation of IViewTileMediaEngine

#Region "Implementation of IViewTileStation"

    ''' <summary>
    ''' -1 means not locked. A value of 0 or more is pushed into StationId at once and from then on
    ''' overrides what StationId returns. Example: StationId held 2 and the lock is set to 4, so
    ''' StationId now reports 4. Setting the lock back to -1 pushes nothing, so the stored station
    ''' stays at 4, the value the lock last wrote.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get

        Set(value As Integer)
            If (Not _LockToStationId.Equals(value)) Then
                _LockToStationId = value

                'if we're locked to a station, use that for the station
                If _LockToStationId >= 0 Then StationId = _LockToStationId

                NotifyPropertyChanged(NameOf(LockToStationId))
            End If
        End Set
    End Property

    ''' <summary>
    ''' -1 is the unlocked state; SetXml also falls back to -1 when the layout has no
    ''' lockToStationId element.
    ''' </summary>
    Private _LockToStationId As Integer = -1

    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            ' In the getter the lock wins regardless of MyriadDatabase, while the setter below
            ' coerces only when a database is attached.
            If _LockToStationId >= 0 Then
                Return _LockToStationId
            End If

            Return _StationId
        End Get

        Set(value As Integer)

            'if we're locked to station, always use that for the station
            If (MyriadDatabase IsNot Nothing AndAlso _LockToStationId >= 0) Then value = _LockToStationId
            ' Example with a database attached and a lock of 3: assigning 7 is rewritten to 3, so
            ' _StationId becomes 3, and nothing is raised if it already held 3.
            If (Not _StationId.Equals(value)) Then
                _StationId = value

                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Private _StationId As Integer = -1

    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get

        Set(value As Integer)
            If (Not _AttributesStationId.Equals(value)) Then
                _AttributesStationId = value

                NotifyPropertyChanged(NameOf(AttributesStationId))
            End If
        End Set
    End Property

    Private _AttributesStationId As Integer

#End Region ' Implementation of IViewTileStation

#Region "Implementation of IViewTileNotification"

    ''' <summary>
    ''' Raised only by ExecuteRequestJumpToMediaItem in this class.
    ''' </summary>
    Public Event SendEventNotification As IViewTileNotification.SendEventNotificationEventHandler Implements IViewTileNotification.SendEventNotification

#End Region ' Implementation of IViewTileNotification

#Region "Implementation of IViewTile"

    Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
        Get
            Return _EventSubscriber
        End Get
    End Property

    Private WithEvents _EventSubscriber As EventSubscriber = New EventSubscriber

    ''' <summary>
    ''' Builds the view models from the current engine. If MediaEngine has not been set yet,
    ''' CreateViewModels returns without building anything.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        ' Set up the view model
        CreateViewModels()


    End Sub

    ''' <summary>
    ''' Same rebuild as StartTile, so it picks up any player range loaded or edited since then.
    ''' </summary>
    Public Sub RestartTile() Implements IViewTile.RestartTile
        CreateViewModels()

    End Sub

    ''' <summary>
    ''' Disposes both view models and clears the dependency properties. Clearing PlayersViewModel
    ''' fires PlayersViewModelChanged, which re-queries both commands. The engine subscription stays
    ''' in place, so a later configuration event builds the view models again.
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
    ''' Given Nothing, it restores the defaults used for a fresh tile. Otherwise it reads each
    ''' setting and uses the supplied default when the element is missing. Returns True in both
    ''' branches.
    ''' </summary>
    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        If x Is Nothing Then
            ' Going through the property setter also runs the station lock logic, but -1 pushes
            ' nothing into StationId.
            LockToStationId = -1 'out of range

            ' A value of 0 at both range ends means every player is shown; see how
            ' CreateViewModels widens them.
            FirstPlayerNumber = 0
            LastPlayerNumber = 0
            _FirstRecorderNumber = 0
            _LastRecorderNumber = 0
            ShowPlayers = True
            ShowRecorders = True

            KnobSize = 25
            RidgeThickness = 1

            ShowProgressOnWaveform = False
            OverlayTitlesOverWaveform = True
            ShowPlayerCaptionsWhenEmpty = True
            ShowPlayerCaptionPanel = False
            ShowMediaPreviewButtonOnCaptionPanel = False
            PlayerCaptionPanelPosition = Dock.Left

            ShowRequestJumpToMediaItem = True

            Orientation = Orientation.Horizontal
        Else
            ' Read through ReadSettingFromXml, unlike the other settings, which use ReadXmlValue;
            ' the fallback is -1, the unlocked state.
            LockToStationId = ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)
            ShowPlayers = ReadXmlValue(Of Boolean)(x, "showPlayers", True)

            ' The element names say index, but the values are the 1-based player numbers that
            ' GetXml writes from the same properties. A missing element gives 0, which matches
            ' GetXml leaving out values of 0 or below.
            FirstPlayerNumber = ReadXmlValue(Of Integer)(x, "firstPlayerIndex", 0)
            LastPlayerNumber = ReadXmlValue(Of Integer)(x, "lastPlayerIndex", 0)


            ShowRecorders = ReadXmlValue(Of Boolean)(x, "showRecorders", True)
            KnobSize = ReadXmlValue(of Double)(x, "knobSize", 25d)
            RidgeThickness = ReadXmlValue(Of Double)(x, "ridgeThickness", 1d)

            ShowProgressOnWaveform = ReadXmlValue(of Boolean)(x, "showProgressOnWaveform", false)
            OverlayTitlesOverWaveform = ReadXmlValue(of Boolean)(x, "overlayTitlesOverWaveform", True)
            ShowPlayerCaptionsWhenEmpty = ReadXmlValue(of Boolean)(x, "showPlayerCaptionsWhenEmpty", True)

            ShowPlayingOutline = ReadXmlValue(of Boolean)(x, "showPlayingOutline", False)

            ' Colors.Red and a uniform thickness of 4.0 are used when the layout has no outline
            ' settings.
            PlayingOutlineColor = ReadXmlValue(Of Color)(x, "playingOutlineColor", Colors.Red)
            PlayingOutlineThickness = ReadXmlValue(of Thickness)(x, "playingOutlineThickness", New Thickness(4.0d))

            ShowPlayerCaptionPanel = ReadXmlValue(of Boolean)(x, "showPlayerCaptionPanel", false)
            ShowMediaPreviewButtonOnCaptionPanel = ReadXmlValue(Of Boolean)(x, "showMediaPreviewButtonOnCaptionPanel", False)
            PlayerCaptionPanelPosition = ReadXmlValue(of Dock)(x, "playerCaptionPanelPosition", Dock.Left)

            ShowRequestJumpToMediaItem = ReadXmlValue(Of Boolean)(x, "showRequestJumpToMediaItem", True)

            Orientation = ReadXmlValue(Of System.Windows.Controls.Orientation)(x, "orientation", Orientation.Horizontal)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the settings SetXml reads, under a mediaPlayersViewSettings root. The player range
    ''' ends are left out when they are 0 or negative, so a layout that shows all players has no
    ''' range elements, and SetXml reads them back as 0. Orientation is written as its enum name
    ''' instead of through ToXElement.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Dim settings =
            <mediaPlayersViewSettings>
                <%= ToXElement(LockToStationId, "lockToStationId") %>
                <%= ToXElement(_ShowPlayers, "showPlayers") %>
                <%= If(_FirstPlayerNumber <= 0, Nothing, ToXElement(_FirstPlayerNumber, "firstPlayerIndex")) %>
                <%= If(_LastPlayerNumber <= 0, Nothing, ToXElement(_LastPlayerNumber, "lastPlayerIndex")) %>

                <%= ToXElement(_ShowRecorders, "showRecorders") %>

                <%= ToXElement(KnobSize, "knobSize") %>
                <%= ToXElement(RidgeThickness, "ridgeThickness") %>

                <%= ToXElement(ShowProgressOnWaveform, "showProgressOnWaveform") %>
                <%= ToXElement(OverlayTitlesOverWaveform, "overlayTitlesOverWaveform") %>
                <%= ToXElement(ShowPlayerCaptionsWhenEmpty, "showPlayerCaptionsWhenEmpty") %>
                <%= ToXElement(ShowPlayerCaptionPanel, "showPlayerCaptionPanel") %>
                <%= ToXElement(ShowMediaPreviewButtonOnCaptionPanel, "showMediaPreviewButtonOnCaptionPanel") %>
                <%= ToXElement(PlayerCaptionPanelPosition, "playerCaptionPanelPosition") %>
                <%= ToXElement(ShowRequestJumpToMediaItem, "showRequestJumpToMediaItem") %>
                <%= ToXElement(ShowPlayingOutline, "showPlayingOutline") %>
                <%= ToXElement(PlayingOutlineColor, "playingOutlineColor") %>
                <%= ToXElement(PlayingOutlineThickness, "playingOutlineThickness") %>
                <orientation><%= _Orientation.ToString() %></orientation>
            </mediaPlayersViewSettings>

        Return settings
    End Function

#End Region ' Implementation of IViewTile

    ''' <summary>
    ''' A value of 0 or less at either end means no bound on that side; CreateViewModels resolves
    ''' the actual range.
    ''' </summary>
    Private _FirstPlayerNumber As Integer = 0
    Private _LastPlayerNumber As Integer = 0
    Private _ShowPlayers As Boolean = True
    ''' <summary>
    ''' The recorder range is resolved by the same rule as the player range in CreateViewModels.
    ''' </summary>
    Private _FirstRecorderNumber As Integer = 0
    Private _LastRecorderNumber As Integer = 0
    Private _ShowRecorders As Boolean = True

    '''<summary>
    ''' The first player to show - note that the first player is player 1, the second is player 2 and so on.
    ''' Leave this set to 0 to show all players, and you will need to save the Layout for this setting to take effect.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Name:="First Visible Player", Description:="The first player to show - note that the first player is player 1, the second is player 2 and so on." & vbCrLf & _
                                                        "Leave this set to 0 to show all players, and you will need to save the Layout for this setting to take effect.")>
    Public Property FirstPlayerNumber As Integer
        Get
            Return _FirstPlayerNumber
        End Get
        Set(value As Integer)
            ' Only stores and notifies; the players shown change at the next CreateViewModels
            ' call, not here.
            If Not _FirstPlayerNumber.Equals(value) Then
                _FirstPlayerNumber = value
                NotifyPropertyChanged(NameOf(FirstPlayerNumber))
            End If
        End Set
    End Property


    '''<summary>
    ''' The last player to show - note that the first player is player 1, the second is player 2 and so on.
    ''' Leave this set to 0 to show all players, and you will need to save the Layout for this setting to take effect.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Name:="Last Visible Player", Description:="The last player to show - note that the first player is player 1, the second is player 2 and so on." & vbCrLf &
                                                       "Leave this set to 0 to show all players, and you will need to save the Layout for this setting to take effect.")>
    Public Property LastPlayerNumber As Integer
        Get
            Return _LastPlayerNumber
        End Get
        Set(value As Integer)
            If Not _LastPlayerNumber.Equals(value) Then
                _LastPlayerNumber = value
                NotifyPropertyChanged(NameOf(LastPlayerNumber))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored, notified and saved; CreateViewModels builds the players view model whatever its
    ''' value.
    ''' </summary>
    <ViewTileLayoutSetting>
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

    <ViewTileLayoutSetting>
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

    ''' <summary>
    ''' Rebuilds both view models from the engine's current players and recorders. Without an engine
    ''' it does nothing, and any existing view models are left untouched.
    ''' </summary>
    Private Sub CreateViewModels()
        If _MediaEngine Is Nothing Then Return

        ' The whole rebuild is handed to DispatchService.Invoke. It assigns dependency properties,
        ' which WPF permits only on the thread that owns the view.
        DispatchService.Invoke(
            Sub()
                ' Rebuild the view model

                'Dispose the existing one (if any)
                If PlayersViewModel IsNot Nothing Then
                    ' The old view models are disposed before new ones are built. Setting
                    ' PlayersViewModel to Nothing fires its change callback and re-queries the
                    ' commands.
                    PlayersViewModel.Dispose()
                    PlayersViewModel = Nothing
                End If
                If RecordersViewModel IsNot Nothing Then
                    RecordersViewModel.Dispose()
                    RecordersViewModel = Nothing
                End If

                With _MediaEngine
                    '===== First the media players

                    Dim firstPlayerNumber = _FirstPlayerNumber
                    Dim lastPlayerNumber = _LastPlayerNumber
                    Dim players = .MediaPlayers

                    ' Ends of 0 or below are widened: the first becomes 1, and the last becomes
                    ' the larger of the player count and the resolved first. Example with 8
                    ' players: 0 to 0 gives 1 to 8, 3 to 0 gives 3 to 8, and 12 to 0 gives 12 to
                    ' 12 before ToRange is applied.
                    If firstPlayerNumber <= 0 Then firstPlayerNumber = 1
                    If lastPlayerNumber <= 0 Then lastPlayerNumber = Max(players.NumberPlayers, firstPlayerNumber)

                    ' Create the players view model

                    Dim pvm = New MediaPlayersViewModel

                    ' Skipped entirely when the engine has no players, so the view model is still
                    ' assigned but empty. Both ends pass through ToRange with bounds 1 and the
                    ' player count. If the first then exceeds the last, the For loop runs zero
                    ' times; for example, 6 to 4 adds no players.
                    If players.NumberPlayers > 0 Then
                        ' Make sure we've got a valid range of players to display.
                        For playerNumber = ToRange(firstPlayerNumber, 1, players.NumberPlayers) To _
                                           ToRange(lastPlayerNumber, 1, players.NumberPlayers)

                            ' Players is looked up by the player number itself, starting at 1.
                            Dim player = players.Players(playerNumber)

                            Dim pvmItem As New MediaPlayerViewModel(player, MyriadDatabase)

                            pvm.Players.Add(pvmItem)

                        Next
                    End If

                    ' Assign the players view model
                    PlayersViewModel = pvm

                    '===== Then the recorders
                    firstPlayerNumber = _FirstRecorderNumber
                    ' The recorder range reuses the same local variables and the same widening
                    ' rule, with Devices.Count in place of the player count.
                    lastPlayerNumber = _LastRecorderNumber
                    Dim recorders = .MediaRecorders

                    If firstPlayerNumber <= 0 Then firstPlayerNumber = 1
                    If lastPlayerNumber <= 0 Then lastPlayerNumber = Max(recorders.Devices.Count, firstPlayerNumber)

                    ' Create the recorders view model

                    Dim rvm = New MediaRecordersViewModel

                    If recorders.Devices.Count > 0 Then
                        For recorderNumber = ToRange(firstPlayerNumber, 1, recorders.Devices.Count) To _
                                             ToRange(lastPlayerNumber, 1, recorders.Devices.Count)
                            Dim recorder = recorders.Devices(recorderNumber)

                            ' The cast requires every device in the range to be a
                            ' MediaRecorderAudio. Any other type raises InvalidCastException
                            ' inside the dispatched rebuild.
                            Dim rvmItem = New MediaRecorderViewModel(CType(recorder, MediaRecorderAudio), MyriadDatabase)

                            rvm.Recorders.Add(rvmItem)
                        Next
                    End If

                    ' Assign the recorders view model
                    RecordersViewModel = rvm
                End With

            End Sub)

    End Sub

    ''' <summary>
    ''' Held as a dependency property; each assignment, including Nothing, runs
    ''' PlayersViewModelChanged.
    ''' </summary>
    Public Property PlayersViewModel As MediaPlayersViewModel
        Get
            Return GetValue(PlayersViewModelProperty)
        End Get
        Set(value As MediaPlayersViewModel)
            SetValue(PlayersViewModelProperty, value)
        End Set
    End Property

    Public Shared ReadOnly PlayersViewModelProperty As DependencyProperty = _
                               DependencyProperty.Register( _
                                     "PlayersViewModel", _
                                     GetType( MediaPlayersViewModel ), _
                                     GetType( MediaPlayersView ), _
                                     new PropertyMetadata( AddressOf PlayersViewModelChanged ) )

    ''' <summary>
    ''' Re-queries both commands, because the player items whose media ids they read were just
    ''' replaced.
    ''' </summary>
    Private Shared Sub PlayersViewModelChanged( d As DependencyObject, e As DependencyPropertyChangedEventArgs )
        Dim view = TryCast( d, MediaPlayersView )
        If view Is Nothing Then Return

        ' Handle the change.
        view.OpenMediaItemInPreviewPlayerCommand.RaiseCanExecuteChanged
        view.RequestJumpToMediaItemCommand.RaiseCanExecuteChanged
    End Sub

    Public Property RecordersViewModel As MediaRecordersViewModel
        Get
            Return GetValue(RecordersViewModelProperty)
        End Get
        Set(value As MediaRecordersViewModel)
            SetValue(RecordersViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike PlayersViewModel, it has no change callback, so replacing the recorders leaves the
    ''' commands alone.
    ''' </summary>
    Public Shared ReadOnly RecordersViewModelProperty As DependencyProperty = _
                               DependencyProperty.Register( _
                                     "RecordersViewModel", _
                                     GetType( MediaRecordersViewModel ), _
                                     GetType( MediaPlayersView ), _
                                     new PropertyMetadata() )

    ''' <summary>
    ''' Plain notifying property. SetXml defaults it to Horizontal, and GetXml saves it as the enum
    ''' name.
    ''' </summary>
    <ViewTileLayoutSetting>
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


    ' Declare private fields
    Private _Orientation As Orientation = Orientation.Horizontal
    ''' <summary>
    ''' Backing fields for the display options below. Before SetXml runs, only the fields with
    ''' initialisers differ from their type's default value.
    ''' </summary>
    Private _OverlayTitlesOverWaveform As Boolean = True
    Private _showProgressOnWaveform As Boolean
    Private _ShowPlayerCaptionsWhenEmpty As Boolean
    Private _ShowPlayingOutline As Boolean
    Private _PlayingOutlineColor As Color
    Private _PlayingOutlineThickness As Thickness
    Private _ShowPlayerCaptionPanel As Boolean
    Private _PlayerCaptionPanelPosition As Dock
    Private _ShowMediaPreviewButtonOnCaptionPanel As Boolean
    Private _ShowRequestJumpToMediaItem As Boolean = True

    ''' <summary>
    ''' Each option below follows the same pattern: the setter stores and notifies only on a real
    ''' change, and GetXml and SetXml carry the value in an element named after the property in
    ''' camel case.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Description:="Overlay the titling information over the waveform")>
    Public Property OverlayTitlesOverWaveform As Boolean 
        Get
            Return _OverlayTitlesOverWaveform
        End Get
        Set(value As Boolean)
            If Not _OverlayTitlesOverWaveform.Equals(value) Then
                _OverlayTitlesOverWaveform = value
                NotifyPropertyChanged(NameOf(OverlayTitlesOverWaveform))
            End If
        End Set
    End Property


    <ViewTileLayoutSetting>
    <Display(Name:="Show Progress on Waveform", Description:="Show the progress of playback through the item by highlighting the waveform")>
    Public Property ShowProgressOnWaveform As Boolean
        Get
            Return _showProgressOnWaveform
        End Get
        Set(value As Boolean)
            If Not _showProgressOnWaveform.Equals(value) Then
                _showProgressOnWaveform = value
                NotifyPropertyChanged(NameOf(ShowProgressOnWaveform))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting>
    <Display(Description:="Show the player captions within the player when the player is empty")>
    Public Property ShowPlayerCaptionsWhenEmpty As Boolean
        Get
            Return _ShowPlayerCaptionsWhenEmpty
        End Get
        Set(value As Boolean)
            If Not _ShowPlayerCaptionsWhenEmpty.Equals(value) Then
                _ShowPlayerCaptionsWhenEmpty = value
                NotifyPropertyChanged(NameOf(ShowPlayerCaptionsWhenEmpty))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order values 51 to 53 keep the three outline settings together in the Display ordering.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Name:="Show an outline when playing", Description:="Shows a coloured border around the player when it's playing.", Order:=51)>
    Public Property ShowPlayingOutline As Boolean
        Get
            Return _ShowPlayingOutline
        End Get
        Set(value As Boolean)
            If Not _ShowPlayingOutline.Equals(value) Then
                _ShowPlayingOutline = value
                NotifyPropertyChanged(NameOf(ShowPlayingOutline))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting>
    <Display(Name:="Outline colour when playing", Description:="Select the colour for the border shown around the player when it's playing.", Order:=52)>
    Public Property PlayingOutlineColor As Color
        Get
            Return _PlayingOutlineColor
        End Get
        Set(value As Color)
            If Not _PlayingOutlineColor.Equals(value) Then
                _PlayingOutlineColor = value
                NotifyPropertyChanged(NameOf(PlayingOutlineColor))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting>
    <Display(Name:="Outline thickness when playing", Description:="Select the thickness for the border shown around the player when it's playing.", Order:=53)>
    Public Property PlayingOutlineThickness As Thickness
        Get
            Return _PlayingOutlineThickness
        End Get
        Set(value As Thickness)
            If Not _PlayingOutlineThickness.Equals(value) Then
                _PlayingOutlineThickness = value
                NotifyPropertyChanged(NameOf(PlayingOutlineThickness))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting>
    <Display(Order:=95)>
    Public Property ShowPlayerCaptionPanel As Boolean
        Get
            Return _ShowPlayerCaptionPanel
        End Get
        Set(value As Boolean)
            If Not _ShowPlayerCaptionPanel.Equals(value) Then
                _ShowPlayerCaptionPanel = value
                NotifyPropertyChanged(NameOf(ShowPlayerCaptionPanel))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Chooses the side of the player where the caption panel sits; SetXml defaults it to Left.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Description:="The position adjacent to the main player to show the caption. You must also turn on the ShowPlayerCaptionPanel option", Order:=96)>
    Public Property PlayerCaptionPanelPosition As Dock
        Get
            Return _PlayerCaptionPanelPosition
        End Get
        Set(value As Dock)
            If Not _PlayerCaptionPanelPosition.Equals(value) Then
                _PlayerCaptionPanelPosition = value
                NotifyPropertyChanged(NameOf(PlayerCaptionPanelPosition))
            End If
        End Set
    End Property

    <ViewTileLayoutSetting>
    <Display(Name:="Show Media Preview Button on the Caption Panel", Description:="Shows a button on the Caption Panel to open the current media item in the Media Preview window.", Order:=97)>
    Public Property ShowMediaPreviewButtonOnCaptionPanel As Boolean
        Get
            Return _ShowMediaPreviewButtonOnCaptionPanel
        End Get
        Set(value As Boolean)
            If Not _ShowMediaPreviewButtonOnCaptionPanel.Equals(value) Then
                _ShowMediaPreviewButtonOnCaptionPanel = value
                NotifyPropertyChanged(NameOf(ShowMediaPreviewButtonOnCaptionPanel))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored and saved only; CanExecuteRequestJumpToMediaItem does not read it.
    ''' </summary>
    <ViewTileLayoutSetting>
    <Display(Name:="Show 'Jump to this Media Item...' right click menu option", Description:="Shows the 'Jump to this Media Item...' option in the right-click menu.")>
    Public Property ShowRequestJumpToMediaItem As Boolean
        Get
            Return _ShowRequestJumpToMediaItem
        End Get
        Set(value As Boolean)
            If Not _ShowRequestJumpToMediaItem.Equals(value)
                _ShowRequestJumpToMediaItem = value
                NotifyPropertyChanged(NameOf(ShowRequestJumpToMediaItem))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Expects a MediaPlayerView control as its parameter, unlike
    ''' OpenMediaItemInPreviewPlayerCommand, which takes a MediaPlayerViewModel. A parameter of the
    ''' other type leaves the command disabled.
    ''' </summary>
    Public ReadOnly Property RequestJumpToMediaItemCommand As _
            DelegateCommand(Of Object) = New DelegateCommand(Of Object)(
                AddressOf ExecuteRequestJumpToMediaItem,
                AddressOf CanExecuteRequestJumpToMediaItem)

    ''' <summary>
    ''' Enabled only when the parameter is a MediaPlayerView whose MediaPlayer has a non-zero
    ''' MediaId; a MediaId of 0 disables it.
    ''' </summary>
    Private Function CanExecuteRequestJumpToMediaItem(item As Object) As Boolean
        If item Is Nothing Then Return False

        Dim mediaPlayerView = TryCast(item, MediaPlayerView)
        If mediaPlayerView?.MediaPlayer Is Nothing Then Return False

        Return mediaPlayerView.MediaPlayer.MediaId <> 0
    End Function

    Private Sub ExecuteRequestJumpToMediaItem(item As Object)
        ' Checks again, because Execute can be called without a prior CanExecute query.
        If CanExecuteRequestJumpToMediaItem(item) = False Then Return

        Dim mediaId = 0

        Dim mediaPlayerView = TryCast(item, MediaPlayerView)
        If mediaPlayerView?.MediaPlayer IsNot Nothing Then
            mediaId = mediaPlayerView.MediaPlayer.MediaId
            If mediaId = 0 Then Return

            ' The notification carries the media id and the StationId the getter reports, so a
            ' locked tile always sends its lock station.
            RaiseEvent SendEventNotification(Me, New EventNotificationStructure(EventNotificationStructure.SourceEnum.RequestJumpToMediaItem, New JumpToMediaIdRequestNotificationMessage(mediaId, StationId)))
        End If
    End Sub

    ''' <summary>
    ''' Expects a MediaPlayerViewModel, the item type that CreateViewModels adds to
    ''' PlayersViewModel.Players.
    ''' </summary>
    Public ReadOnly Property OpenMediaItemInPreviewPlayerCommand As _
        DelegateCommand(Of Object) = New DelegateCommand(Of Object)(AddressOf OpenMediaItemInPreviewPlayer,
                                                                    AddressOf CanOpenMediaItemInPreviewPlayer)

    Private Function CanOpenMediaItemInPreviewPlayer(item As Object) As Boolean
        If item Is Nothing Then Return False

        Dim mpvm = TryCast(item, MediaPlayerViewModel)
        If mpvm?.MediaPlayer Is Nothing Then Return False

        Return mpvm.MediaPlayer.MediaId <> 0
    End Function

    Private Sub OpenMediaItemInPreviewPlayer(item As Object)
        If CanOpenMediaItemInPreviewPlayer(item) = False Then Return

        Dim mpvm = TryCast(item, MediaPlayerViewModel)
        If mpvm?.MediaPlayer Is Nothing Then Return

        ' Every step of the chain is null-conditional, so if the state has no media item or
        ' DeepCopy returns Nothing, no event is raised. The event carries DeepCopy's result
        ' together with the StationId the getter reports.
        Dim mediaItemCopy = mpvm?.MediaPlayer?.State?.MediaItem?.DeepCopy()
        If mediaItemCopy Is Nothing Then Return

        RaiseEvent PreviewMediaItem(Me, New IViewTileMediaPreviewSource.PreviewMediaItemEventArgs(StationId, mediaItemCopy))
    End Sub

    ''' <summary>
    ''' Create and ChangeActiveMedia can change a player's MediaId, which both can-execute checks
    ''' read, so the commands are told to re-query. All other actions are ignored.
    ''' </summary>
    Private Sub _MediaEngine_ActionEvent(sender As MediaEngine, player As MediaPlayerBase, ByVal e As MediaPlayerState.PlayerEventArgs) Handles _MediaEngine.ActionEvent

        Select Case e.Action
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.Create,
                 MediaPlayerState.PlayerEventArgs.ActionEnum.ChangeActiveMedia

                OpenMediaItemInPreviewPlayerCommand.RaiseCanExecuteChanged()
                RequestJumpToMediaItemCommand.RaiseCanExecuteChanged()

        End Select
    End Sub

#Region "Implementation of IViewTileMediaPreviewSource"

    ''' <summary>
    ''' Raised only by OpenMediaItemInPreviewPlayer.
    ''' </summary>
    Public Event PreviewMediaItem As IViewTileMediaPreviewSource.PreviewMediaItemEventHandler Implements IViewTileMediaPreviewSource.PreviewMediaItem

#End Region ' Implementation of IViewTileMediaPreviewSource

    ''' <summary>
    ''' Calls UnMuteOutputAsync with TimeSpan.Zero on every player in the engine and does not await
    ''' the returned tasks. It returns early when there is no engine, the players collection is
    ''' Nothing or it has no items.
    ''' </summary>
    Private Sub PlayerView_OnMuteButtonClicked( sender As Object, e As RoutedEventArgs )
        If _MediaEngine?.MediaPlayers?.Players Is Nothing OrElse Not _MediaEngine.MediaPlayers.Players.Values.HasItems() Then Return

        For Each player As MediaPlayerBase In _MediaEngine.MediaPlayers.Players.Values
            player.UnMuteOutputAsync(TimeSpan.Zero)
        Next
    End Sub
End Class
