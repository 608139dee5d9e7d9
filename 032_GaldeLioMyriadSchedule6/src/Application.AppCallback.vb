Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' The calls the database layer and the tiles make back into the program (IAppCallback): docked
''' progress, the engine of a station, quick play, imports, library browsing and report items.
''' </summary>
Partial Public Class Application

    ''' <summary>
    ''' The progress windows shown for each docked progress bar, until it is released.
    ''' </summary>
    Private ReadOnly _DockedProgressWindows As New Dictionary(Of ProgressClass, ProgressBarWindow)

    Public Function RequestDockedProgressBar(sender As Object, style As IAppCallback.RequestProgressBarStyleEnum) As ProgressClass Implements IAppCallback.RequestDockedProgressBar
        Return New ProgressClass With {
            .MultiLine = (style = IAppCallback.RequestProgressBarStyleEnum.MultiLine),
            .ShowCancel = (style = IAppCallback.RequestProgressBarStyleEnum.ShowCancelButton)}
    End Function

    Public Sub DisplayDockedProgressBar(sender As Object, progress As ProgressClass) Implements IAppCallback.DisplayDockedProgressBar
        If progress Is Nothing OrElse _DockedProgressWindows.ContainsKey(progress) Then Return
        Dim w As New ProgressBarWindow(progress) With {.ShowEventLog = False}
        Dim element = TryCast(sender, FrameworkElement)
        Dim ownerWindow = If(element Is Nothing, MainWindow, If(Window.GetWindow(element), MainWindow))
        If ownerWindow IsNot Nothing AndAlso ownerWindow IsNot w Then w.Owner = ownerWindow
        HelperWpf.CenterOverElement(w, If(element, ownerWindow))
        _DockedProgressWindows(progress) = w
        w.Show()
    End Sub

    Public Sub ReleaseDockedProgressBar(sender As Object, progress As ProgressClass) Implements IAppCallback.ReleaseDockedProgressBar
        Dim w As ProgressBarWindow = Nothing
        If progress Is Nothing OrElse Not _DockedProgressWindows.TryGetValue(progress, w) Then Return
        _DockedProgressWindows.Remove(progress)
        w.Close()
    End Sub

    ''' <summary>
    ''' An open station's own engine, else the program's.
    ''' </summary>
    Public Function GetMediaEngine(stationId As Integer) As MediaEngine Implements IAppCallback.GetMediaEngine
        Dim station As ActiveStationInfo = Nothing
        If ActiveStations.TryGetValue(stationId, station) AndAlso station.MediaEngine IsNot Nothing Then Return station.MediaEngine
        Return MediaEngine
    End Function

    ''' <summary>
    ''' Cues the item as QuickCueMediaItemAsync does, then plays it; the player's reference, or 0.
    ''' </summary>
    Public Async Function QuickPlayMediaItemAsync(sender As Object, params As QuickPlayParams, silentMode As Boolean) As Task(Of Integer) Implements IAppCallback.QuickPlayMediaItemAsync
        Dim reference = Await QuickCueMediaItemAsync(sender, params, silentMode)
        If reference <= 0 Then Return reference
        Dim player = params.MediaEngine.MediaPlayers.Players.Values.FirstOrDefault(Function(p) p.Reference = reference)
        If player IsNot Nothing AndAlso Await player.PlayAsync() Then Return reference
        Return 0
    End Function

    Public Function ImportFilesAsync(e As IViewTileEditable.ImportFilesEventArgs, overwriteExisting As Boolean) As Task(Of Boolean) Implements IAppCallback.ImportFilesAsync
        Return DesktopAppShared.ImportFilesAsync(e, overwriteExisting)
    End Function

    Public Function BrowseForLibraryItemAsync(parentElement As FrameworkElement, databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser, mediaEngine As MediaEngine, params As MediaLibrary.BrowseForLibraryItemParams) As Task(Of MediaItem) Implements IAppCallback.BrowseForLibraryItemAsync
        Dim station As ActiveStationInfo = Nothing
        If params IsNot Nothing Then ActiveStations.TryGetValue(params.StationId, station)
        Return PlayoutCoreUIShared.BrowseForLibraryItemAsync(parentElement, databaseBasic, currentUser, If(mediaEngine, GetMediaEngine(If(params?.StationId, 0))),
                                                             station?.Qae, Me, station?.StationRecentInformation, params)
    End Function

    Public ReadOnly Property OpenReportItemDelegate As IAppCallback.OpenReportItemMethod Implements IAppCallback.OpenReportItemDelegate
        Get
            Return AddressOf ReportManagement.OpenReportItemHandlerAsync
        End Get
    End Property

End Class
