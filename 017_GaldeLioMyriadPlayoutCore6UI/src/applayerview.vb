' A WPF tile that shows the auto player's current item as a waveform together with the played
' time, remaining time and percent played. The waveform is drawn from the view model's PeakFile
' and the figures come from the engine's position callbacks. The view gets those callbacks only
' while it is registered with the view model's context. The ViewModel setter and the Loaded and
' Unloaded handlers keep that registration in step with the current view model. Most of the tile
' lifecycle, layout XML and playlist callbacks are left empty.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.Common6
Imports System.Windows.Markup

''' <summary>
''' Acts as a dashboard tile, an engine callback target and a binding source for its own time
''' properties.
''' </summary>
Public Class APPlayerView
    Implements IViewTile, IAutoPlayerEngineCallback, INotifyPropertyChanged


#Region "Properties and Events"

    ''' <summary>
    ''' Bindings match on the name passed here, so callers use NameOf to keep it in step with the
    ''' property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Because the field is WithEvents, assigning it moves the PeakFile handler at the bottom of
    ''' the class from the old view model to the new one.
    ''' </summary>
    Private WithEvents _ViewModel As UI.AutoPlayer.AutoPlayerViewModel
    Public Property ViewModel As UI.AutoPlayer.AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(value As UI.AutoPlayer.AutoPlayerViewModel)
            ' When the field is still Nothing this branch always runs, even if Nothing is assigned
            ' again; in that case only the notification has any effect.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then

                If _ViewModel IsNot Nothing Then
                    ' The old context is released first so it stops driving a view that now shows
                    ' another view model.
                    _ViewModel?.Context?.UnregisterCallback(Me)
                End If

                _ViewModel = value
                NotifyPropertyChanged(NameOf(ViewModel))

                _ViewModel?.Context?.RegisterCallback(Me)

                'draw the peakfile and everything
                If _ViewModel IsNot Nothing Then
                    ' The waveform is drawn at once because the new view model may already hold a
                    ' peak file, and PropertyChanged only reports later changes.
                    OnPeakFileChanged()
                End If
            End If
        End Set
    End Property

    Private _MediaItem As MediaItem
    Public Property MediaItem As MediaItem
        Get

            Return _MediaItem
        End Get
        Private Set(value As MediaItem)
            If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                _MediaItem = value

                NotifyPropertyChanged(NameOf(MediaItem))
            End If
        End Set
    End Property

    Private _TimePlayed As TimeSpan
    Public Property TimePlayed As TimeSpan
        Get
            Return _TimePlayed
        End Get
        Private Set(value As TimeSpan)
            ' Position callbacks fire more often than the rounded value changes, so this check
            ' holds notifications to real changes; two reports that round to the same second raise
            ' only one.
            If Not _TimePlayed.Equals(value) Then
                _TimePlayed = value
                NotifyPropertyChanged(NameOf(TimePlayed))
            End If
        End Set
    End Property

    Private _TimeRemaining As TimeSpan
    Public Property TimeRemaining As TimeSpan
        Get
            Return _TimeRemaining
        End Get
        Private Set(value As TimeSpan)
            If Not _TimeRemaining.Equals(value) Then
                _TimeRemaining = value
                NotifyPropertyChanged(NameOf(TimeRemaining))
            End If
        End Set
    End Property

    Private _PositionPercent As Double
    Public Property PositionPercent As Double
        Get
            Return _PositionPercent
        End Get
        Private Set(value As Double)
            ' Double.Equals counts NaN as equal to NaN, so repeated NaN values raise no
            ' notification.
            If Not _PositionPercent.Equals(value) Then
                _PositionPercent = value

                NotifyPropertyChanged(NameOf(PositionPercent))
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The field initializer runs before the constructor body, so the watcher exists even before
    ''' InitializeComponent.
    ''' </summary>
    Private _MetricsWatcher As ViewWatcher = New ViewWatcher(Me)
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return My.Resources.PlayoutStringResources.AutoplayerPlayerText
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The tile has no ribbon, so the getter always reports it minimised and the setter discards
    ''' the value.
    ''' </summary>
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' This and CurrentUser pass straight through to the view model's context, so they need
    ''' ViewModel to be set before use.
    ''' </summary>
    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings
        Get
            Return ViewModel.Context.SharedSettings
        End Get
        Set(value As SharedSettings)
            ViewModel.Context.SharedSettings = value
        End Set
    End Property

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return ViewModel.Context.MyriadDatabase.CurrentUser
        End Get
        Set(value As MyriadUser)
            ViewModel.Context.MyriadDatabase.CurrentUser = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The work goes through DispatchService because WaveformControl is a UI element and the view
    ''' model may change PeakFile from another thread. ViewModel is read when the delegate runs, not
    ''' when it is queued. The play position is reset only when the peak file is cleared, and the
    ''' display is updated in both cases.
    ''' </summary>
    Private Sub OnPeakFileChanged()
        Common6.DispatchService.Invoke(Sub()
                                           If ViewModel.PeakFile Is Nothing Then
                                               'nothing playing right now, so clear everything
                                               WaveformControl.PeakFile = Nothing
                                               WaveformControl.PlayPositionTime = TimeSpan.Zero
                                           Else
                                               WaveformControl.PeakFile = ViewModel.PeakFile
                                           End If

                                           WaveformControl.UpdateDisplay(True)
                                       End Sub)


    End Sub

#Region "callbacks"

    ''' <summary>
    ''' The state is read straight from the media player rather than passed in. Played and remaining
    ''' time go through separate rounding helpers before they are stored. The setters raise
    ''' PropertyChanged on whichever thread the engine calls from.
    ''' </summary>
    Public Sub EnginePositionChanged() Implements IAutoPlayerEngineCallback.EnginePositionChanged

        With ViewModel.Context.MediaPlayer.State
            TimePlayed = RoundDownToSecond(.PlayedTimeReported)
            TimeRemaining = RoundUpToSecond(.RemainingTimeReported)
            PositionPercent = .OverallPercentPlayedReported
        End With

    End Sub

    ''' <summary>
    ''' This view reacts only to position changes, item ends and PeakFile changes, so this and the
    ''' other empty engine callbacks exist only to satisfy the interface.
    ''' </summary>
    Public Sub EngineItemStarted(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemStarted
        'Do Nothing
    End Sub

    Public Sub EngineItemPaused(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemPaused

    End Sub

    Public Sub EngineItemEnded(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemEnded

        ' Both times are cleared on the UI thread when an item ends, while PositionPercent keeps
        ' its last value until the next position callback.
        Common6.DispatchService.Invoke(Sub()
                                           TimePlayed = TimeSpan.Zero
                                           TimeRemaining = TimeSpan.Zero
                                       End Sub)

    End Sub

    Public Sub EnginePadListAdded(item As Object) Implements IAutoPlayerEngineCallback.EnginePadListAdded

    End Sub

    Public Sub EngineLevelsChanged(levels As AutoPlayerEngine.LevelChangedEventArgs) Implements IAutoPlayerEngineCallback.EngineLevelsChanged
        'do nothing
    End Sub

    Public Sub ItemGroupChanged(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupChanged


    End Sub

    Public Sub ItemGroupRemoved(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupRemoved

    End Sub

    Public Sub ItemGroupAdded(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupAdded

    End Sub

#End Region

    Private Sub APPlayerView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF formats bound values with en-US unless Language is set, so the thread's current
        ' culture is applied here for the time displays.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

        ' Unloading removes the registration, so it is made again here; RegisterCallback
        ' ignores a view already registered by the setter.
        ViewModel?.Context?.RegisterCallback(Me)
    End Sub

    ''' <summary>
    ''' Between Unloaded and the next Loaded the view gets no engine callbacks, so its times may be
    ''' out of date when it is shown again.
    ''' </summary>
    Private Sub APPlayerView_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Loading again registers again with the current ViewModel's context.
        ViewModel?.Context?.UnregisterCallback(Me)
    End Sub

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        ' The element's content is never read; any non-null element counts as success, and GetXml
        ' saves nothing back.
        Return x IsNot Nothing
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Return Nothing
    End Function

    Public Sub StartTile() Implements IViewTile.StartTile
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile

    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
    End Sub

    Public Sub PlaylistCreated() Implements IAutoPlayerEngineCallback.PlaylistCreated

    End Sub

    Public Sub PlaylistDeleted() Implements IAutoPlayerEngineCallback.PlaylistDeleted

    End Sub

    Public Sub PlaylistRenamed() Implements IAutoPlayerEngineCallback.PlaylistRenamed

    End Sub

    Public Sub EngineListItemStarted(e As AutoPlayerEngine.PlayListItemEventArgs) Implements IAutoPlayerEngineCallback.EngineListItemStarted

    End Sub

    Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        ' Only PeakFile triggers a redraw; changes to any other view model property are ignored
        ' here.
        If e.PropertyName.Equals(NameOf(ViewModel.PeakFile)) Then
            OnPeakFileChanged()
        End If
    End Sub
End Class
