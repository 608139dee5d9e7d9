' Choosing the weather provider that a station's settings name.
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather

Namespace SmartInfo

    Partial Public Class SmartInfoEngine

        ''' <summary>
        ''' A new provider for the station's weather settings; Nothing when the station has no
        ''' weather provider, or one that has no reader here.
        ''' </summary>
        Friend Shared Function GetNewWeatherProvider(stationSettings As StationSettings) As IWeatherProvider
            If stationSettings?.Weather Is Nothing Then Return Nothing
            Select Case stationSettings.Weather.Provider
                Case StationSettings.WeatherProviderEnum.UkMetOffice
                    Return New UkMetOfficeDataHubWeatherProvider()
                Case StationSettings.WeatherProviderEnum.WeatherWatcher
                    Return New WeatherWatcherProvider()
                Case StationSettings.WeatherProviderEnum.IoMGovernment
                    Return New IoMGovWeather()
                Case StationSettings.WeatherProviderEnum.OpenWeatherMap
                    Return New OpenWeatherMapProvider()
                Case StationSettings.WeatherProviderEnum.AusBOM
                    Return New AusBomWeatherProvider()
                Case StationSettings.WeatherProviderEnum.CanadaMSC
                    Return New CanadaMscWeatherProvider()
                Case StationSettings.WeatherProviderEnum.Generic
                    Return New RssFeedCustomProvider()
                Case Else
                    Return Nothing
            End Select
        End Function

    End Class

End Namespace
