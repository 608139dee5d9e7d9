Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Shows the players and recorders of the data context's PlayersViewModel.Players and
''' RecordersViewModel.Recorders as tiles: caption panel, item title and progress for a player,
''' caption and running time for a recorder.
''' </summary>
Partial Public Class MediaPlayersView

    Public Sub New()
        InitializeComponent()
        SetOutlineBrush(PlayingOutlineColor)
    End Sub

    ''' <summary>
    ''' The playing outline is drawn with this brush, kept in step with PlayingOutlineColor.
    ''' </summary>
    Private Sub SetOutlineBrush(color As Color)
        Resources("PlayingOutlineBrush") = New SolidColorBrush(color)
    End Sub

    ''' <summary>Shows a player's caption panel while it holds no item.</summary>
    Public Shared ReadOnly ShowPlayerCaptionsWhenEmptyProperty As DependencyProperty =
        DependencyProperty.Register("ShowPlayerCaptionsWhenEmpty", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property ShowPlayerCaptionsWhenEmpty As Boolean
        Get
            Return CType(GetValue(ShowPlayerCaptionsWhenEmptyProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayerCaptionsWhenEmptyProperty, value)
        End Set
    End Property

    ''' <summary>Shows how far each player has played.</summary>
    Public Shared ReadOnly ShowProgressOnWaveformProperty As DependencyProperty =
        DependencyProperty.Register("ShowProgressOnWaveform", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property ShowProgressOnWaveform As Boolean
        Get
            Return CType(GetValue(ShowProgressOnWaveformProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowProgressOnWaveformProperty, value)
        End Set
    End Property

    ''' <summary>Draws the item title over the progress rather than above it.</summary>
    Public Shared ReadOnly OverlayTitlesOverWaveformProperty As DependencyProperty =
        DependencyProperty.Register("OverlayTitlesOverWaveform", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(False))
    Public Property OverlayTitlesOverWaveform As Boolean
        Get
            Return CType(GetValue(OverlayTitlesOverWaveformProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(OverlayTitlesOverWaveformProperty, value)
        End Set
    End Property

    ''' <summary>How many players the view model holds.</summary>
    Public Shared ReadOnly NumberOfPlayersProperty As DependencyProperty =
        DependencyProperty.Register("NumberOfPlayers", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property NumberOfPlayers As Integer
        Get
            Return CType(GetValue(NumberOfPlayersProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(NumberOfPlayersProperty, value)
        End Set
    End Property

    ''' <summary>The first player shown (1-based; 0 for the first).</summary>
    Public Shared ReadOnly FirstPlayerNumberProperty As DependencyProperty =
        DependencyProperty.Register("FirstPlayerNumber", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property FirstPlayerNumber As Integer
        Get
            Return CType(GetValue(FirstPlayerNumberProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(FirstPlayerNumberProperty, value)
        End Set
    End Property

    ''' <summary>The last player shown (0 for the last).</summary>
    Public Shared ReadOnly LastPlayerNumberProperty As DependencyProperty =
        DependencyProperty.Register("LastPlayerNumber", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property LastPlayerNumber As Integer
        Get
            Return CType(GetValue(LastPlayerNumberProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(LastPlayerNumberProperty, value)
        End Set
    End Property

    ''' <summary>How many recorders the view model holds.</summary>
    Public Shared ReadOnly NumberOfRecordersProperty As DependencyProperty =
        DependencyProperty.Register("NumberOfRecorders", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property NumberOfRecorders As Integer
        Get
            Return CType(GetValue(NumberOfRecordersProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(NumberOfRecordersProperty, value)
        End Set
    End Property

    ''' <summary>The first recorder shown (1-based; 0 for the first).</summary>
    Public Shared ReadOnly FirstRecorderNumberProperty As DependencyProperty =
        DependencyProperty.Register("FirstRecorderNumber", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property FirstRecorderNumber As Integer
        Get
            Return CType(GetValue(FirstRecorderNumberProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(FirstRecorderNumberProperty, value)
        End Set
    End Property

    ''' <summary>The last recorder shown (0 for the last).</summary>
    Public Shared ReadOnly LastRecorderNumberProperty As DependencyProperty =
        DependencyProperty.Register("LastRecorderNumber", GetType(Integer), GetType(MediaPlayersView), New PropertyMetadata(0))
    Public Property LastRecorderNumber As Integer
        Get
            Return CType(GetValue(LastRecorderNumberProperty), Integer)
        End Get
        Set(value As Integer)
            SetValue(LastRecorderNumberProperty, value)
        End Set
    End Property

    ''' <summary>Shows the players.</summary>
    Public Shared ReadOnly ShowPlayersProperty As DependencyProperty =
        DependencyProperty.Register("ShowPlayers", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property ShowPlayers As Boolean
        Get
            Return CType(GetValue(ShowPlayersProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayersProperty, value)
        End Set
    End Property

    ''' <summary>Shows the recorders.</summary>
    Public Shared ReadOnly ShowRecordersProperty As DependencyProperty =
        DependencyProperty.Register("ShowRecorders", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property ShowRecorders As Boolean
        Get
            Return CType(GetValue(ShowRecordersProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowRecordersProperty, value)
        End Set
    End Property

    ''' <summary>Lays the tiles out side by side or one under another.</summary>
    Public Shared ReadOnly OrientationProperty As DependencyProperty =
        DependencyProperty.Register("Orientation", GetType(Orientation), GetType(MediaPlayersView), New PropertyMetadata(Orientation.Horizontal))
    Public Property Orientation As Orientation
        Get
            Return CType(GetValue(OrientationProperty), Orientation)
        End Get
        Set(value As Orientation)
            SetValue(OrientationProperty, value)
        End Set
    End Property

    ''' <summary>Shows each player's caption panel.</summary>
    Public Shared ReadOnly ShowPlayerCaptionPanelProperty As DependencyProperty =
        DependencyProperty.Register("ShowPlayerCaptionPanel", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property ShowPlayerCaptionPanel As Boolean
        Get
            Return CType(GetValue(ShowPlayerCaptionPanelProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayerCaptionPanelProperty, value)
        End Set
    End Property

    ''' <summary>The side of the tile the caption panel sits on.</summary>
    Public Shared ReadOnly PlayerCaptionPanelPositionProperty As DependencyProperty =
        DependencyProperty.Register("PlayerCaptionPanelPosition", GetType(Dock), GetType(MediaPlayersView), New PropertyMetadata(Dock.Top))
    Public Property PlayerCaptionPanelPosition As Dock
        Get
            Return CType(GetValue(PlayerCaptionPanelPositionProperty), Dock)
        End Get
        Set(value As Dock)
            SetValue(PlayerCaptionPanelPositionProperty, value)
        End Set
    End Property

    ''' <summary>Shows the preview button on the caption panel.</summary>
    Public Shared ReadOnly ShowMediaPreviewButtonOnCaptionPanelProperty As DependencyProperty =
        DependencyProperty.Register("ShowMediaPreviewButtonOnCaptionPanel", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(False))
    Public Property ShowMediaPreviewButtonOnCaptionPanel As Boolean
        Get
            Return CType(GetValue(ShowMediaPreviewButtonOnCaptionPanelProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowMediaPreviewButtonOnCaptionPanelProperty, value)
        End Set
    End Property

    ''' <summary>Run with the player's view model to find its item in the library.</summary>
    Public Shared ReadOnly RequestJumpToMediaItemCommandProperty As DependencyProperty =
        DependencyProperty.Register("RequestJumpToMediaItemCommand", GetType(ICommand), GetType(MediaPlayersView))
    Public Property RequestJumpToMediaItemCommand As ICommand
        Get
            Return CType(GetValue(RequestJumpToMediaItemCommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(RequestJumpToMediaItemCommandProperty, value)
        End Set
    End Property

    ''' <summary>Shows the button that runs RequestJumpToMediaItemCommand.</summary>
    Public Shared ReadOnly ShowRequestJumpToMediaItemProperty As DependencyProperty =
        DependencyProperty.Register("ShowRequestJumpToMediaItem", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(False))
    Public Property ShowRequestJumpToMediaItem As Boolean
        Get
            Return CType(GetValue(ShowRequestJumpToMediaItemProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowRequestJumpToMediaItemProperty, value)
        End Set
    End Property

    ''' <summary>Run with the player's view model to preview its item.</summary>
    Public Shared ReadOnly OpenMediaItemInPreviewPlayerCommandProperty As DependencyProperty =
        DependencyProperty.Register("OpenMediaItemInPreviewPlayerCommand", GetType(ICommand), GetType(MediaPlayersView))
    Public Property OpenMediaItemInPreviewPlayerCommand As ICommand
        Get
            Return CType(GetValue(OpenMediaItemInPreviewPlayerCommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(OpenMediaItemInPreviewPlayerCommandProperty, value)
        End Set
    End Property

    ''' <summary>The name some views give ShowPlayerCaptionPanel: False hides each player's caption panel too.</summary>
    Public Shared ReadOnly IsCaptionVisibleProperty As DependencyProperty =
        DependencyProperty.Register("IsCaptionVisible", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(True))
    Public Property IsCaptionVisible As Boolean
        Get
            Return CType(GetValue(IsCaptionVisibleProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(IsCaptionVisibleProperty, value)
        End Set
    End Property

    ''' <summary>The name some views give PlayerCaptionPanelPosition; setting it sets that.</summary>
    Public Shared ReadOnly CaptionDockProperty As DependencyProperty =
        DependencyProperty.Register("CaptionDock", GetType(Dock), GetType(MediaPlayersView), New PropertyMetadata(Dock.Top, Sub(d, e) d.SetValue(PlayerCaptionPanelPositionProperty, e.NewValue)))
    Public Property CaptionDock As Dock
        Get
            Return CType(GetValue(CaptionDockProperty), Dock)
        End Get
        Set(value As Dock)
            SetValue(CaptionDockProperty, value)
        End Set
    End Property

    ''' <summary>Outlines a player while it plays.</summary>
    Public Shared ReadOnly ShowPlayingOutlineProperty As DependencyProperty =
        DependencyProperty.Register("ShowPlayingOutline", GetType(Boolean), GetType(MediaPlayersView), New PropertyMetadata(False))
    Public Property ShowPlayingOutline As Boolean
        Get
            Return CType(GetValue(ShowPlayingOutlineProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowPlayingOutlineProperty, value)
        End Set
    End Property

    ''' <summary>The colour of the playing outline.</summary>
    Public Shared ReadOnly PlayingOutlineColorProperty As DependencyProperty =
        DependencyProperty.Register("PlayingOutlineColor", GetType(Color), GetType(MediaPlayersView), New PropertyMetadata(Colors.Red, Sub(d, e) CType(d, MediaPlayersView).SetOutlineBrush(CType(e.NewValue, Color))))
    Public Property PlayingOutlineColor As Color
        Get
            Return CType(GetValue(PlayingOutlineColorProperty), Color)
        End Get
        Set(value As Color)
            SetValue(PlayingOutlineColorProperty, value)
        End Set
    End Property

    ''' <summary>The thickness of the playing outline.</summary>
    Public Shared ReadOnly PlayingOutlineThicknessProperty As DependencyProperty =
        DependencyProperty.Register("PlayingOutlineThickness", GetType(Thickness), GetType(MediaPlayersView), New PropertyMetadata(New Thickness(2)))
    Public Property PlayingOutlineThickness As Thickness
        Get
            Return CType(GetValue(PlayingOutlineThicknessProperty), Thickness)
        End Get
        Set(value As Thickness)
            SetValue(PlayingOutlineThicknessProperty, value)
        End Set
    End Property

End Class
