' Starting an engine for a station: its database, settings and the periodic weather, traffic and
' custom tab reads that its station's internet services call for.
Imports System.Device.Location
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic

Namespace SmartInfo

    Partial Public Class SmartInfoEngine

        Private Shared ReadOnly TrafficRefreshInterval As TimeSpan = TimeSpan.FromMinutes(15)
        Private Shared ReadOnly CustomTabRefreshInterval As TimeSpan = TimeSpan.FromMinutes(15)

        Public Sub New(engineId As Integer, database As MyriadDatabaseBase, stationId As Integer, settings As DatabaseSettings.SmartInfoSettings, downloadInformation As Boolean, silentMode As Boolean)
            _EngineId = engineId
            _Settings = settings
            _DownloadItemInformation = downloadInformation
            MyriadDatabaseBasic = database
            If stationId = _StationId AndAlso database IsNot Nothing Then
                ' The station id is unchanged, so its setter would not load the station's settings.
                _StationSettings = database.GetStationSettings(Max(stationId, 0), True)
                _AttributesStationId = database.GetStationAttributesId(stationId)
                _StationInfo = _MyriadDatabaseFull?.GetStationInfo(stationId)
            Else
                Me.StationId = stationId
            End If
            SetupInternetServices(silentMode)
        End Sub

        Public ReadOnly Property EngineId As Integer
            Get
                Return _EngineId
            End Get
        End Property

        ''' <summary>
        ''' (Re)starts the periodic reads for the current station: weather, traffic and custom tab 1,
        ''' each only when the database has internet services and the station names a provider.
        ''' Each read runs once now, and again whenever its timer elapses.
        ''' </summary>
        Public Sub SetupInternetServices(silentMode As Boolean)
            StopInternetServiceTimers()
            _IsInternetServicesSetup = True
            If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing OrElse _StationSettings Is Nothing Then Return

            Dim weatherProvider As Weather.IWeatherProvider = GetNewWeatherProvider(_StationSettings)
            If weatherProvider IsNot Nothing Then
                _WeatherTimer = New Timers.Timer(Math.Max(1, weatherProvider.RefreshInterval.TotalMilliseconds)) With {.AutoReset = False}
                _WeatherTimer.Start()
                Dim unusedWeatherRead = ReadLatestWeatherAsync(False)
            End If

            TrafficProvider = GetNewTrafficProvider(_StationSettings)
            If TrafficProvider IsNot Nothing Then
                _TrafficTimer = New Timers.Timer(TrafficRefreshInterval.TotalMilliseconds) With {.AutoReset = False}
                _TrafficTimer.Start()
                Dim unusedTrafficRead = ReadLatestTrafficAsync(silentMode)
            Else
                TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
            End If

            CustomTab1Provider = GetNewCustomTabProvider(_StationSettings.SmartInfo?.CustomTab1)
            If CustomTab1Provider IsNot Nothing Then
                _CustomTab1Timer = New Timers.Timer(CustomTabRefreshInterval.TotalMilliseconds) With {.AutoReset = False}
                _CustomTab1Timer.Start()
                Dim unusedCustomTabRead = ReadLatestCustomTab1Async(silentMode)
            Else
                CustomTab1InfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
            End If
        End Sub

        Private Sub StopInternetServiceTimers()
            _WeatherTimer?.Stop()
            _WeatherTimer = Nothing
            _TrafficTimer?.Stop()
            _TrafficTimer = Nothing
            _CustomTab1Timer?.Stop()
            _CustomTab1Timer = Nothing
        End Sub

        ''' <summary>
        ''' A new provider for the station's traffic settings, placed at the station's location;
        ''' Nothing when the station has no traffic provider, or one that has no reader here.
        ''' </summary>
        Protected Overridable Function GetNewTrafficProvider(stationSettings As StationSettings) As ISmartInfoTrafficProvider
            Dim traffic = stationSettings?.Traffic
            If traffic Is Nothing Then Return Nothing
            Dim location As GeoCoordinate = Nothing
            If stationSettings.InternetServices IsNot Nothing Then
                location = New GeoCoordinate(CDbl(stationSettings.InternetServices.LocationLatitude), CDbl(stationSettings.InternetServices.LocationLongitude))
            End If
            Select Case traffic.Provider
                Case StationSettings.TrafficProviderEnum.HERE
                    Return New HERETrafficProvider With {.Settings = stationSettings, .ComparisonLocation = location}
                Case StationSettings.TrafficProviderEnum.HighwaysEngland
                    Return New HighwaysEnglandProvider With {.Settings = traffic.HighwaysEnglandSettings, .ComparisonLocation = location}
                Case StationSettings.TrafficProviderEnum.BRARIVONorway
                    Return New BRARIVONorwayTrafficProvider With {.Settings = traffic.BRARIVONorwaySettings, .ComparisonLocation = location}
                Case StationSettings.TrafficProviderEnum.TrafficWales
                    Return New TrafficWalesProvider With {.Settings = traffic.TrafficWalesSettings, .ComparisonLocation = location}
                Case StationSettings.TrafficProviderEnum.TrafficGeneric
                    Return New TrafficGenericProvider With {.Settings = traffic.TrafficGenericSettings, .ComparisonLocation = location}
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' The feed reader of a custom tab; Nothing when the tab has no provider.
        ''' </summary>
        Protected Overridable Function GetNewCustomTabProvider(tabSettings As StationSettings.SmartInfoSettings.CustomTabSettings) As ISmartInfoCustomProvider
            If tabSettings Is Nothing OrElse tabSettings.Provider = StationSettings.CustomTabProviderEnum.None Then Return Nothing
            Return New RssFeedCustomProvider With {.Settings = tabSettings}
        End Function

        ''' <summary>
        ''' The kind of facts read for an item when a read names none.
        ''' </summary>
        Public Property SongfactsFactType As Songfacts.FactsTypeEnum
            Get
                Return _SongfactsFactType
            End Get
            Set(value As Songfacts.FactsTypeEnum)
                If Not _SongfactsFactType.Equals(value) Then
                    _SongfactsFactType = value
                    NotifyPropertyChanged("SongfactsFactType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The weather tab's heading, naming the provider of the report shown.
        ''' </summary>
        Public Property WeatherProviderHeading As String
            Get
                Return _WeatherProviderHeading
            End Get
            Set(value As String)
                If _WeatherProviderHeading <> value Then
                    _WeatherProviderHeading = value
                    NotifyPropertyChanged("WeatherProviderHeading")
                End If
            End Set
        End Property

        ' The traffic and custom tab states, set on the UI thread by the reads.

        Private Sub SetTrafficLoading()
            TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.Loading
        End Sub

        ''' <summary>
        ''' A failed read keeps any report already shown; with none, the tab shows no results.
        ''' </summary>
        Private Sub SetTrafficError()
            If LatestTrafficReport Is Nothing Then TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
        End Sub

        Private Sub Custom1StartWait()
            CustomTab1InfoLevel = SmartInfoItem.InformationLevelEnum.Loading
        End Sub

        Private Sub Custom1CannotRead()
            If LatestCustomTab1Report Is Nothing Then CustomTab1InfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
        End Sub

        Private Sub Custom1NewCustomTab1Report(report As CustomTabReport)
            LatestCustomTab1Report = report
            CustomTab1InfoLevel = SmartInfoItem.InformationLevelEnum.Results
        End Sub

    End Class

End Namespace
