Imports System.Threading
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' Shows a media item of a station and how often the station's log schedules it in the week
''' each side of its reference date. Opened without an item, the window follows the items the
''' event notifier reports, and is the one reused for them.
''' </summary>
Partial Public Class MediaItemInformationWindow
    Inherits Window

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public ReadOnly Property IsFollowingEventNotifier As Boolean

    Public Sub New(database As MyriadDatabase, stationId As Integer, appCallback As IAppCallback)
        InitializeComponent()
        _MyriadDatabase = database
        InfoViewControl.StationId = stationId
        IsFollowingEventNotifier = True
    End Sub

    Public Sub New(database As MyriadDatabase, stationId As Integer, mediaEngine As MediaEngine, qae As QnxtAudioEngine, directoryDatabase As DirectoryDatabase, stationRecentInfo As StationRecentInformation, appCallback As IAppCallback)
        InitializeComponent()
        _MyriadDatabase = database
        InfoViewControl.StationId = stationId
    End Sub

    Public Function DisplayItemAsync(item As MediaItem) As Task
        Return InfoViewControl.DisplayAsync(_MyriadDatabase, item, Date.Now)
    End Function

    Public Function DisplayLogItemAsync(item As LogItem, historyDateType As MediaItemInfoHistoryDateTypeEnum) As Task
        Dim referenceDate As Date = Date.Now
        If historyDateType = MediaItemInfoHistoryDateTypeEnum.ScheduledLogPosition Then referenceDate = item.EstimatedStartDateTimeUtc.ToLocalTime
        Return InfoViewControl.DisplayAsync(_MyriadDatabase, item.MediaItem, referenceDate)
    End Function

End Class

''' <summary>
''' Holds the station and the media item its content shows, with the item's scheduled plays a day.
''' </summary>
Public Class MediaItemInfoView
    Inherits ContentControl
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property StationId As Integer

    Public Property MediaItem As MediaItem

    Public Property History As List(Of String)

    Public Sub New()
        DataContext = Me
    End Sub

    Friend Async Function DisplayAsync(database As MyriadDatabase, item As MediaItem, referenceDate As Date) As Task
        MediaItem = item
        History = Nothing
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(Nothing))
        If item Is Nothing OrElse database Is Nothing Then Return

        Dim infoVm As New MyriadDatabaseCore6.MediaItemInfoViewModel
        If Await infoVm.ReadScheduledLogHistoryAsync(database, StationId, referenceDate.Date.AddDays(-7), referenceDate.Date.AddDays(8), item.MediaId, Nothing, False, CancellationToken.None, True) Then
            History = (From d In infoVm.ScheduledLogHistory
                       Let plays = d.HourCount.Sum(Function(h) If(h Is Nothing, 0, h.ItemPlayCount))
                       Where plays > 0
                       Select $"{d.ScheduledDate:d}: {plays}").ToList
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(NameOf(History)))
        End If
    End Function

End Class
