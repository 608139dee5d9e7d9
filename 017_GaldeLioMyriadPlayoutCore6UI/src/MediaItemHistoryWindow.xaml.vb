Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

''' <summary>
''' The play history of a media item, or of an artist's items, at one station: each day of the
''' weeks up to today, hour by hour, read from the station's scheduled log.
''' </summary>
Partial Public Class MediaItemHistoryWindow
    Implements INotifyPropertyChanged

    Public Enum DisplayModeEnum
        ''' <summary>The plays of the media item (MediaId), with those of its artists.</summary>
        Items
        ''' <summary>The plays of the selected artist's items.</summary>
        Artists
        ''' <summary>The artist history report: as Artists.</summary>
        ArtistHistory
    End Enum

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)
    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _StationId As Integer
    Private ReadOnly _AppCallback As IAppCallback

    Public ReadOnly Property ViewModel As New MediaItemInfoViewModel
    Public ReadOnly Property RefreshDisplayCommand As DelegateCommand
    Public Property DisplayMode As DisplayModeEnum
    Public ReadOnly Property Artists As New ObservableCollection(Of ArtistInfo)

    Private _MediaId As Integer
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            _MediaId = value
            NotifyPropertyChanged(NameOf(MediaId))
        End Set
    End Property

    Private _SelectedArtist As ArtistInfo
    Public Property SelectedArtist As ArtistInfo
        Get
            Return _SelectedArtist
        End Get
        Set(value As ArtistInfo)
            _SelectedArtist = value
            NotifyPropertyChanged(NameOf(SelectedArtist))
        End Set
    End Property

    Private _Weeks As Integer = 4
    ''' <summary>How many weeks, up to this one, the history covers.</summary>
    Public Property Weeks As Integer
        Get
            Return _Weeks
        End Get
        Set(value As Integer)
            _Weeks = Math.Max(1, value)
            NotifyPropertyChanged(NameOf(Weeks))
        End Set
    End Property

    Public Sub New(database As MyriadDatabase, stationId As Integer, appCallback As IAppCallback)
        _MyriadDatabase = database
        _StationId = stationId
        _AppCallback = appCallback
        RefreshDisplayCommand = New DelegateCommand(AddressOf RefreshDisplay)
        InitializeComponent()
        Title = "Media History"
    End Sub

    ''' <summary>
    ''' Reads the artists the window offers; False when they can't be read.
    ''' </summary>
    Public Async Function LoadInformationAsync(silentMode As Boolean) As Task(Of Boolean)
        If _MyriadDatabase?.Media Is Nothing Then Return False
        Dim result = Await _MyriadDatabase.Media.ReadAllArtistsAsync(MyriadMedia.MediaFieldInUseEnum.InUse)
        If result?.Result Is Nothing Then
            If Not silentMode AndAlso result?.FailOrExceptionMessage > "" Then MessageBox.Show(result.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        Artists.Clear()
        For Each artist In result.Result
            Artists.Add(artist)
        Next
        Return True
    End Function

    Public Sub SelectArtistById(artistId As Integer)
        SelectedArtist = Artists.FirstOrDefault(Function(a) a.ArtistId = artistId)
    End Sub

    Private Async Sub RefreshDisplay()
        Dim artistIds As New List(Of Integer)
        Dim mediaId As Integer = 0
        If DisplayMode = DisplayModeEnum.Items Then
            mediaId = _MediaId
            Dim item = If(mediaId > 0, _MyriadDatabase.Media.ReadItem(mediaId, False), Nothing)
            If item?.Artists IsNot Nothing Then artistIds.AddRange(item.Artists.Select(Function(a) a.ArtistId).Where(Function(id) id > 0))
        ElseIf _SelectedArtist IsNot Nothing Then
            artistIds.Add(_SelectedArtist.ArtistId)
        End If
        SetHourColumns(If(DisplayMode = DisplayModeEnum.Items, NameOf(ItemDayHourCount.HourCountClass.ItemPlayCount), NameOf(ItemDayHourCount.HourCountClass.ArtistPlayCount)))
        Using New WaitCursor()
            Await ViewModel.ReadScheduledLogHistoryAsync(_MyriadDatabase, _StationId, Date.Today.AddDays(-7 * (_Weeks - 1)), Date.Today, mediaId, artistIds,
                                                         System.Threading.CancellationToken.None, False)
        End Using
    End Sub

    ''' <summary>
    ''' One column an hour, showing the count the mode is about.
    ''' </summary>
    Private Sub SetHourColumns(countName As String)
        Do While HistoryGrid.Columns.Count > 1
            HistoryGrid.Columns.RemoveAt(1)
        Loop
        For h = 0 To 23
            HistoryGrid.Columns.Add(New DataGridTextColumn With {.Header = h.ToString("00"), .Binding = New Data.Binding($"HourCount[{h}].{countName}")})
        Next
    End Sub

End Class
