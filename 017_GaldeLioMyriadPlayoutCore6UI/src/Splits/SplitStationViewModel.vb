Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports GaldeLio.Common6.UI.Wpf
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Splits

Namespace Splits
    ''' <summary>
    ''' One split station's advert breaks for a window of hours, read from its split player.
    ''' </summary>
    Public Class SplitStationViewModel
        Implements INotifyPropertyChanged, IDisposable

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _SplitPlayer As SplitPlayerBase
        Private _Breaks As New List(Of AdvertBreakViewModel)

        Public Sub New(database As MyriadDatabase, stationId As Integer, splitPlayer As SplitPlayerBase)
            _SplitPlayer = splitPlayer
            StationInfo = New StationInfoViewModel(database?.GetStationInfo(stationId))
        End Sub

        Public ReadOnly Property StationInfo As StationInfoViewModel

        ''' <summary>
        ''' When set, a read asked to follow playback moves the window to the hour of the break that
        ''' is playing.
        ''' </summary>
        Public Property AutoFollowPlayingBreaks As Boolean

        ''' <summary>
        ''' Given this station and its breaks, returns the breaks to show; the split manager lines
        ''' them up with the other split stations here.
        ''' </summary>
        Public Property CheckBreaksWithParentDelegate As Func(Of SplitStationViewModel, List(Of AdvertBreakViewModel), List(Of AdvertBreakViewModel))

        Public Property SplitAdvertBackColor As Color = HelperWpf.GetFromOaColor(12648447L)
        Public Property SplitAdvertTextColor As Color = Colors.Black

        Private _StartDateTimeUtc As Date
        Public Property StartDateTimeUtc As Date
            Get
                Return _StartDateTimeUtc
            End Get
            Set(value As Date)
                If Not _StartDateTimeUtc.Equals(value) Then
                    _StartDateTimeUtc = value
                    NotifyPropertyChanged(NameOf(StartDateTimeUtc))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The length of the window, in hours; scrolling moves by this much.
        ''' </summary>
        Public Property NumberHours As Integer = 1

        Private _VisibleAdvertBreaks As New ObservableCollection(Of AdvertBreakViewModel)
        Public Property VisibleAdvertBreaks As ObservableCollection(Of AdvertBreakViewModel)
            Get
                Return _VisibleAdvertBreaks
            End Get
            Private Set(value As ObservableCollection(Of AdvertBreakViewModel))
                _VisibleAdvertBreaks = value
                NotifyPropertyChanged(NameOf(VisibleAdvertBreaks))
            End Set
        End Property

        ''' <summary>
        ''' The breaks last read for the window, before any lining up with other stations.
        ''' </summary>
        Public Function GetCurrentBreaks() As List(Of AdvertBreakViewModel)
            Return _Breaks.ToList
        End Function

        ''' <summary>
        ''' Reads the player's breaks that fall in the window. The display is refreshed unless the
        ''' caller does it once all stations are read.
        ''' </summary>
        Public Function ReadBreaksAsync(Optional followPlayingBreak As Boolean = False, Optional updateDisplay As Boolean = True) As Task
            If _SplitPlayer Is Nothing Then Return Task.CompletedTask
            If followPlayingBreak AndAlso AutoFollowPlayingBreaks AndAlso _SplitPlayer.CurrentAdvertBreakDateTimeUtc > Date.MinValue Then
                Dim playing = _SplitPlayer.CurrentAdvertBreakDateTimeUtc
                StartDateTimeUtc = playing.Date.AddHours(playing.Hour)
            End If
            Dim windowEnd = StartDateTimeUtc.AddHours(NumberHours)
            Dim oldBreaks = _Breaks
            _Breaks = (From b In _SplitPlayer.GetAdvertBreaks()
                       Where b.ReferenceDateTimeUtc >= StartDateTimeUtc AndAlso b.ReferenceDateTimeUtc < windowEnd
                       Order By b.ReferenceDateTimeUtc
                       Select New AdvertBreakViewModel(b, SplitAdvertBackColor, SplitAdvertTextColor)).ToList
            For Each b In oldBreaks
                b.Dispose()
            Next
            If updateDisplay Then Me.UpdateDisplay()
            Return Task.CompletedTask
        End Function

        Public Sub UpdateDisplay()
            Dim breaks = _Breaks.ToList
            If CheckBreaksWithParentDelegate IsNot Nothing Then breaks = CheckBreaksWithParentDelegate(Me, breaks)
            VisibleAdvertBreaks = New ObservableCollection(Of AdvertBreakViewModel)(If(breaks, New List(Of AdvertBreakViewModel)))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each b In _Breaks
                b.Dispose()
            Next
            _Breaks.Clear()
        End Sub
    End Class
End Namespace
