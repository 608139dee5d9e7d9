Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.Splits

Namespace Connections.SignalR

    ''' <summary>
    ''' The client of an on-air playout's hub (IPlayoutManager): what it holds of the remote playout's
    ''' settings, database, station, QAE and on-air state, its split roles, the counts of the
    ''' commands it sent and the remote media engine that plays through the same hub.
    ''' </summary>
    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

        Public Sub New(applicationType As ClientApplicationTypeEnum)
            MyBase.New(applicationType)
            ClientConnectionType = ClientConnectionTypeEnum.PlayoutManager
            MediaEngineRemote = New MediaEngineRemote(MediaEngineRemote.EngineTypeEnum.SignalR)
        End Sub

        ''' <summary>
        ''' Connects to the playout that holds the station whose split settings carry this external
        ''' reference.
        ''' </summary>
        Public Async Function ConnectAsync(serverAddress As String, splitExternalReference As String, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
            _MultiStationId = -1
            _SplitExternalReference = splitExternalReference
            Return Await ConnectInternalAsync(serverAddress, silentMode)
        End Function

        ''' <summary>
        ''' The remote media engine talks through this client's hub once it is connected.
        ''' </summary>
        Private Sub PlayoutManagerClient_ConnectionStateChanged(sender As Object, e As StateChangeEventArgs) Handles Me.ConnectionStateChanged
            If e.NewState = ConnectionStateEnum.Connected AndAlso MediaEngineRemote IsNot Nothing Then MediaEngineRemote.HubProxy = _HubProxy
        End Sub

#Region "Counters"

        Private _QaeDumpCount As Integer
        Private _QaeToggleChainTypeCount As Integer
        Private _QaeGoCount As Integer
        Private _LogSetChainTypeCount As Integer
        Private _FavouritesPlayedCount As Integer

#End Region

#Region "Split roles"

        Private _IsSplitController As Boolean
        Private _SplitControllerRegisterInformation As ISplitManager.SplitsRegisterInformation
        Private _IsSplitSlave As Boolean
        Private _SplitSlaveRegisterInformation As ISplitManager.SplitsRegisterInformation

        Public ReadOnly Property IsSplitController As Boolean
            Get
                Return _IsSplitController
            End Get
        End Property

        Public ReadOnly Property IsSplitSlave As Boolean
            Get
                Return _IsSplitSlave
            End Get
        End Property

        Public Async Function PerformSplitGroupActionAsync(e As SplitGroupActionEventArgs) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText}
            Try
                Return Await _HubProxy.Invoke(Of BooleanResult)("SplitsPerformSplitGroupAction", e)
            Catch ex As Exception
                Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError("Performing a Split Group action", ex, True, False)}
            End Try
        End Function

        Public Async Function PerformSplitBreakActionAsync(e As SplitBreakActionEventArgs) As Task(Of BooleanResult)
            If _HubProxy Is Nothing Then Return New BooleanResult(False) With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText}
            Try
                Return Await _HubProxy.Invoke(Of BooleanResult)("SplitsPerformSplitBreakAction", e)
            Catch ex As Exception
                Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError("Performing a Split Break action", ex, True, False)}
            End Try
        End Function

        ''' <summary>
        ''' Asks the remote playout for the lengths of its split breaks at these dates; the lengths
        ''' are also raised as SplitBreaksInformationReceived.
        ''' </summary>
        Public Async Function ReadSplitBreakLengthsAsync(breakDates As List(Of DateTime)) As Task(Of SplitBreaksInformationDataTransfer)
            If _HubProxy Is Nothing Then Return New SplitBreaksInformationDataTransfer With {.FailMessage = MyriadDatabaseCore6.My.Resources.RemoteResources.NotConnectedToRemoteSystemText}
            Try
                Dim result = Await _HubProxy.Invoke(Of IPlayoutManager.ReadSplitBreakLengthsResult)("ReadSplitBreakLengths", breakDates)
                Dim transfer As New SplitBreaksInformationDataTransfer With {.Breaks = result?.Breaks, .FailMessage = result?.FailMessage}
                If transfer.Breaks IsNot Nothing Then RaiseEvent SplitBreaksInformationReceived(Me, New SplitBreakInfoEventArgs With {.BreakInfos = transfer.Breaks})
                Return transfer
            Catch ex As Exception
                Return New SplitBreaksInformationDataTransfer With {.FailMessage = ___BRDebug.ReportError("Reading the Split Break lengths", ex, True, False)}
            End Try
        End Function

#End Region

#Region "QAE"

        Private _RequestQaeEvents As Boolean
        ''' <summary>
        ''' Whether the remote QAE's events and items are sent to this client.
        ''' </summary>
        Public Property RequestQaeEvents As Boolean
            Get
                Return _RequestQaeEvents
            End Get
            Set(value As Boolean)
                If _RequestQaeEvents = value Then Return
                _RequestQaeEvents = value
                NotifyPropertyChanged(NameOf(RequestQaeEvents))
                If _HubProxy IsNot Nothing Then DoChangeQaeEventsRequestAsync(value)
            End Set
        End Property

        Private _QaeCurrentItems As QaeItems
        Public ReadOnly Property QaeCurrentItems As QaeItems
            Get
                Return _QaeCurrentItems
            End Get
        End Property

        Private Sub SetQaeCurrentItems(items As QaeItems)
            _QaeCurrentItems = items
            NotifyPropertyChanged(NameOf(QaeCurrentItems))
            RaiseEvent QaeItemsUpdated(Me, items)
        End Sub

#End Region

#Region "Remote state"

        Private _RemoteSettings As IPlayoutManager.Settings
        Public Property RemoteSettings As IPlayoutManager.Settings
            Get
                Return _RemoteSettings
            End Get
            Private Set(value As IPlayoutManager.Settings)
                _RemoteSettings = value
                NotifyPropertyChanged(NameOf(RemoteSettings))
            End Set
        End Property

        Public Property RemoteDatabaseInformation As DatabaseDescription
        Public Property MyriadDatabaseSettings As DatabaseSettings
        Public Property RemoteStationInformation As StationInfo
        Public Property RemoteStationEnablerCodeInformation As StationEnablerCodeInfo
        Public Property MyriadStationSettings As StationSettings

        Private _OnAirStatus As OnAirControl.StatusEnum?
        Public Property OnAirStatus As OnAirControl.StatusEnum?
            Get
                Return _OnAirStatus
            End Get
            Private Set(value As OnAirControl.StatusEnum?)
                _OnAirStatus = value
                NotifyPropertyChanged(NameOf(OnAirStatus))
            End Set
        End Property

        Public Property SmartInfoWeatherReport As WeatherReport
        Public Property SmartInfoTrafficReport As TrafficReport
        Public Property SmartInfoCustomTab1Report As CustomTabReport

        ''' <summary>
        ''' Reads the remote station's on-air control status into OnAirStatus.
        ''' </summary>
        Public Async Function GetOnAirControlStatusAsync() As Task
            If _HubProxy Is Nothing Then Return
            Try
                Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of OnAirControl.StatusEnum))("OnAirControlGetStatus")
                If result IsNot Nothing AndAlso result.FailOrExceptionMessage = "" Then OnAirStatus = result.Result
            Catch ex As Exception
                ___BRDebug.ReportError("Reading the On-Air status", ex, True, False)
            End Try
        End Function

#End Region

#Region "Remote media engine"

        Private _MediaEngineRemote As MediaEngineRemote
        ''' <summary>
        ''' Plays the remote playout's players through this client's hub while it is connected.
        ''' </summary>
        Public Property MediaEngineRemote As MediaEngineRemote
            Get
                Return _MediaEngineRemote
            End Get
            Private Set(value As MediaEngineRemote)
                _MediaEngineRemote = value
                NotifyPropertyChanged(NameOf(MediaEngineRemote))
            End Set
        End Property

        Private Sub ClearRemoteMediaPlayers()
            MediaEngineRemote?.RemoteMediaPlayers?.Players?.Clear()
        End Sub

#End Region

    End Class

End Namespace
