Imports System.Threading.Tasks
Imports GaldeLio.Common6

Namespace SmartInfo.Weather

    ''' <summary>
    ''' Implementations supply weather data for a station; the caller refreshes them on
    ''' RefreshInterval.
    ''' </summary>
    Public Interface IWeatherProvider

        '/ <summary>
        '/ When multiple providers are used, this is the key, otherwise empty/nothing.
        '/ </summary>
        ReadOnly Property ProviderReference As String

        '/ <summary>
        '/ Name of the provider, for display on settings.
        '/ </summary>
        ReadOnly Property ProviderLongCaption As String

        '/ <summary>
        '/ How often to refresh from source.
        '/ </summary>
        ReadOnly Property RefreshInterval As TimeSpan

        '/ <summary>
        '/ Reads the Weather Data from source
        '/ </summary>
        '/ <returns>Task return type WeatherReport</returns>
        Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport)

    End Interface

End Namespace
