Imports System.ComponentModel
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' The segue editor as a tile (and as the content of the segue editor window): it sets up the
''' editor on the station's database, log and media engine the first time it is shown, with an
''' engine of its own in segue edit mode for preview and recording.
''' </summary>
Public Class SegueEditorView
    Inherits System.Windows.Controls.UserControl
    Implements IViewTile
    Implements IViewTilePreferences
    Implements IViewTileDatabase
    Implements IViewTileEngine
    Implements IViewTileQae
    Implements IJogable

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Segue editor"

    Private _SegueEditor As SegueEditor
    Public ReadOnly Property SegueEditor As SegueEditor
        Get
            Return _SegueEditor
        End Get
    End Property

    Public ReadOnly Property IsSegueEditorInitialized As Boolean
        Get
            Return _SegueEditor IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Creates the editor and its preview engine; a second call leaves the first editor in place.
    ''' </summary>
    Public Async Function InitializeSegueEditorAsync() As Task
        If _SegueEditor IsNot Nothing Then Return
        Await Dispatcher.InvokeAsync(
            Sub()
                Dim previewQae As New QnxtAudioEngine With {
                    .SegEditMode = True,
                    .MyriadDatabase = MyriadDatabase,
                    .MediaEngine = MediaEngine,
                    .StationId = StationId,
                    .Log = Qae?.Log}
                _SegueEditor = New SegueEditor With {.CurrentUser = CurrentUser}
                _SegueEditor.Initialise(MyriadDatabase, Qae?.Log, previewQae, StationId, AttributesStationId, False)
                Content = _SegueEditor
            End Sub)
        NotifyPropertyChanged(NameOf(SegueEditor))
        NotifyPropertyChanged(NameOf(IsSegueEditorInitialized))
    End Function

    Public Sub UpdateUserLastActive()
        _SegueEditor?.UpdateUserLastActive()
    End Sub

#End Region

#Region "Tile"

    Public ReadOnly Property TileTitle As String = My.Resources.PlayoutStringResources.SegueEditorText Implements IViewTile.TileTitle
    Public ReadOnly Property HasRibbon As Boolean = False Implements IViewTile.HasRibbon
    Public Property IsRibbonMinimised As Boolean = False Implements IViewTile.IsRibbonMinimised
    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser IsNot value Then
                _CurrentUser = value
                If _SegueEditor IsNot Nothing Then _SegueEditor.CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
            End If
        End Set
    End Property

    Private ReadOnly _MetricsWatcher As New ViewWatcher(Me)
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback
    Public Property MediaEngine As MediaEngine Implements IViewTileEngine.MediaEngine
    Public Property PadMediaList As MediaList Implements IViewTileEngine.PadMediaList
    Public Property Qae As QnxtAudioEngine Implements IViewTileQae.Qae
    Public Property StationRecentInfo As Stations.StationRecentInformation Implements IViewTileQae.StationRecentInfo
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
    Public Property StationId As Integer Implements IViewTileStation.StationId
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId

    Public Sub StartTile() Implements IViewTile.StartTile
        If Not IsSegueEditorInitialized Then InitializeSegueEditorAsync()
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile
        StartTile()
    End Sub

    ''' <summary>
    ''' Stopping ends playback or recording; unloading also lets the editor go.
    ''' </summary>
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
        If _SegueEditor Is Nothing Then Return
        _SegueEditor.StopSegueCommand.Execute()
        If unloading Then
            _SegueEditor.Dispose()
            _SegueEditor = Nothing
            Content = Nothing
        End If
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
        _SegueEditor?.StopSegueCommand.Execute()
    End Sub

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Return <segueEditorViewSettings/>
    End Function

#End Region

#Region "Preferences"

    Private _TilePreferences As New SegEditTilePreferences
    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Get
            Return _TilePreferences
        End Get
        Set(value As PreferencesBase)
            If _TilePreferences IsNot value Then
                _TilePreferences = If(TryCast(value, SegEditTilePreferences), New SegEditTilePreferences)
                NotifyPropertyChanged(NameOf(TilePreferences))
            End If
        End Set
    End Property

    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        TilePreferences = New SegEditTilePreferences
    End Sub

#End Region

#Region "Jog"

    ''' <summary>
    ''' A jog steps the play position a second forwards or backwards.
    ''' </summary>
    Public Async Sub DoJog(jog As IJogable.JogDirection) Implements IJogable.DoJog
        Select Case jog
            Case IJogable.JogDirection.Forwards : Await SeekForwardAsync(TimeSpan.FromSeconds(1))
            Case IJogable.JogDirection.Backwards : Await SeekBackwardAsync(TimeSpan.FromSeconds(1))
        End Select
    End Sub

    ''' <summary>
    ''' The shuttle moves the play position by its amount in seconds.
    ''' </summary>
    Public Sub DoShuttleStart(shuttleAmount As Integer) Implements IJogable.DoShuttleStart
        DoShuttleChanged(shuttleAmount)
    End Sub

    Public Async Sub DoShuttleChanged(shuttleAmount As Integer) Implements IJogable.DoShuttleChanged
        Await SeekForwardAsync(TimeSpan.FromSeconds(shuttleAmount))
    End Sub

    Public Sub DoShuttleFinish() Implements IJogable.DoShuttleFinish
    End Sub

    Public Async Function SeekForwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekForwardAsync
        If _SegueEditor Is Nothing Then Return
        Dim newPosition = _SegueEditor.CurrentPosition + seekAmount
        If newPosition < TimeSpan.Zero Then newPosition = TimeSpan.Zero
        Await _SegueEditor.SeekSegueAsync(newPosition)
    End Function

    Public Async Sub SeekBackward() Implements IJogable.SeekBackward
        Await SeekBackwardAsync(TimeSpan.FromSeconds(1))
    End Sub

    Public Async Function SeekBackwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekBackwardAsync
        Await SeekForwardAsync(-seekAmount)
    End Function

    ''' <summary>
    ''' The segue has no selection: the position moves to the start given.
    ''' </summary>
    Public Async Sub SetSelection(startTime As TimeSpan, duration As TimeSpan) Implements IJogable.SetSelection
        If _SegueEditor IsNot Nothing Then Await _SegueEditor.SeekSegueAsync(startTime)
    End Sub

    Public Sub ProcessButton(buttonKey As String) Implements IJogable.ProcessButton
    End Sub

    Public Sub RecordAction() Implements IJogable.RecordAction
        If _SegueEditor?.StartRecordingVoiceLinkCommand.CanExecute() Then _SegueEditor.StartRecordingVoiceLinkCommand.Execute()
    End Sub

    Public Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean) Implements IJogable.UpdateAudioPosition
        If _SegueEditor IsNot Nothing Then _SegueEditor.CurrentPosition = newPosition
    End Sub

    ''' <summary>
    ''' Play and the hook both start or stop the segue; stop stops playback or recording.
    ''' </summary>
    Public Sub DoPlayPause() Implements IMediaView.DoPlayPause
        _SegueEditor?.PrimaryActionCommand.Execute()
    End Sub

    Public Sub DoPlayHook() Implements IMediaView.DoPlayHook
        _SegueEditor?.PrimaryActionCommand.Execute()
    End Sub

    Public Sub DoStop() Implements IMediaView.DoStop
        _SegueEditor?.StopSegueCommand.Execute()
    End Sub

#End Region

End Class
