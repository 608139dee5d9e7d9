Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections

    ''' <summary>
    ''' What every connection of the playout engine shares: its station, settings and connection
    ''' state, and the now-playing information that the engine keeps per station for all its
    ''' connections to send.
    ''' </summary>
    Public MustInherit Class MyriadConnectionBase
        Implements IMyriadConnection

        Protected ReadOnly _Watcher As New ObjectWatcher(Me)
        Protected ReadOnly _ConnectionStatusSemaphore As New SemaphoreSlim(1, 1)

        Protected Sub New(stationId As Integer)
            _StationId = stationId
        End Sub

#Region "INotifyPropertyChanged"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

#Region "Properties"

        Private ReadOnly _StationId As Integer
        Public ReadOnly Property StationId As Integer Implements IMyriadConnection.StationId
            Get
                Return _StationId
            End Get
        End Property

        Public MustOverride ReadOnly Property ConnectionType As ConnectionTypeEnum Implements IMyriadConnection.ConnectionType

        Public Overridable ReadOnly Property IsBasicConnection As Boolean Implements IMyriadConnection.IsBasicConnection

        Public Overridable ReadOnly Property ServerInformation As String Implements IMyriadConnection.ServerInformation

        Protected _Settings As Stations.Settings.Connections.SettingsBase
        Public Property Settings As Stations.Settings.Connections.SettingsBase Implements IMyriadConnection.Settings
            Get
                Return _Settings
            End Get
            Protected Set(value As Stations.Settings.Connections.SettingsBase)
                _Settings = value
                NotifyPropertyChanged(NameOf(Settings))
            End Set
        End Property

        Public Event IsConnectedChangedEvent(sender As MyriadConnectionBase) Implements IMyriadConnection.IsConnectedChangedEvent

        Private _IsConnected As Boolean
        Public Property IsConnected As Boolean Implements IMyriadConnection.IsConnected
            Get
                Return _IsConnected
            End Get
            Protected Set(value As Boolean)
                If _IsConnected <> value Then
                    _IsConnected = value
                    NotifyPropertyChanged(NameOf(IsConnected))
                    NotifyPropertyChanged(NameOf(ConnectionStatus))
                    RaiseEvent IsConnectedChangedEvent(Me)
                End If
            End Set
        End Property

        Private _IsConnectionRequested As Boolean
        Public Property IsConnectionRequested As Boolean Implements IMyriadConnection.IsConnectionRequested
            Get
                Return _IsConnectionRequested
            End Get
            Protected Set(value As Boolean)
                If _IsConnectionRequested <> value Then
                    _IsConnectionRequested = value
                    NotifyPropertyChanged(NameOf(IsConnectionRequested))
                    NotifyPropertyChanged(NameOf(ConnectionStatus))
                End If
            End Set
        End Property

        Public ReadOnly Property ConnectionStatus As IMyriadConnection.StatusEnum Implements IMyriadConnection.ConnectionStatus
            Get
                If IsConnected Then Return IMyriadConnection.StatusEnum.Connected
                If IsConnectionRequested Then Return IMyriadConnection.StatusEnum.ConnectionRequested
                Return IMyriadConnection.StatusEnum.NotConnected
            End Get
        End Property

#End Region

#Region "Connection"

        Public MustOverride Function RequestConnection(silentMode As Boolean) As Boolean Implements IMyriadConnection.RequestConnection

        Public MustOverride Function ReleaseConnectionAsync(reason As OnAirControl.ReleaseReasonEnum) As Task Implements IMyriadConnection.ReleaseConnectionAsync

#End Region

#Region "Sends"

        Public MustOverride Function SendCurrentShowInfoAsync() As Task(Of Boolean) Implements IMyriadConnection.SendCurrentShowInfoAsync

        Public MustOverride Function SendCurrentAndNextLogItemsAsync() As Task Implements IMyriadConnection.SendCurrentAndNextLogItemsAsync

        Public MustOverride Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of Boolean) Implements IMyriadConnection.SendSocialMessageAsync

        ''' <summary>
        ''' Sends the now-playing items and the current show together.
        ''' </summary>
        Public Overridable Async Function SendAllInfoAsync() As Task Implements IMyriadConnection.SendAllInfoAsync
            Await SendCurrentAndNextLogItemsAsync()
            Await SendCurrentShowInfoAsync()
        End Function

#End Region

#Region "Now playing information, per station"

        Private Shared ReadOnly _CurrentAndNextLogItems As New Concurrent.ConcurrentDictionary(Of Integer, List(Of LogItem))
        Private Shared ReadOnly _CurrentHourInfo As New Concurrent.ConcurrentDictionary(Of Integer, QaeState)

        ''' <summary>
        ''' Takes the engine's running items (the main item first) as the station's now-playing
        ''' list, stores it for the station's connections, and returns it.
        ''' </summary>
        Public Shared Function UpdateCurrentAndNextLogItems(qae As QnxtAudioEngine) As List(Of LogItem)
            If qae Is Nothing Then Return New List(Of LogItem)
            Dim items As List(Of LogItem) = qae.ActiveItems.GetAllItems().
                Where(Function(i) i IsNot Nothing AndAlso i.LogItem IsNot Nothing).
                Select(Function(i) i.LogItem).ToList()
            _CurrentAndNextLogItems(qae.StationId) = items
            Return items
        End Function

        ''' <summary>
        ''' Stores the engine's state (current hour, main item, next timed item) for the station.
        ''' </summary>
        Public Shared Sub UpdatedCurrentHourInfo(qae As QnxtAudioEngine)
            If qae Is Nothing OrElse qae.QaeState Is Nothing Then Return
            _CurrentHourInfo(qae.StationId) = qae.QaeState
        End Sub

        Public Shared Function GetCurrentAndNextLogItems(stationId As Integer) As List(Of LogItem)
            Dim items As List(Of LogItem) = Nothing
            If _CurrentAndNextLogItems.TryGetValue(stationId, items) Then Return items
            Return New List(Of LogItem)
        End Function

        Public Shared Function GetCurrentHourInfo(stationId As Integer) As QaeState
            Dim state As QaeState = Nothing
            _CurrentHourInfo.TryGetValue(stationId, state)
            Return state
        End Function

        ''' <summary>
        ''' Forgets a station's now-playing information, when its local split player goes.
        ''' </summary>
        Protected Shared Sub UnLinkStationNowPlayingInformation(stationId As Integer)
            Dim items As List(Of LogItem) = Nothing
            _CurrentAndNextLogItems.TryRemove(stationId, items)
            Dim state As QaeState = Nothing
            _CurrentHourInfo.TryRemove(stationId, state)
        End Sub

#End Region

    End Class

End Namespace
