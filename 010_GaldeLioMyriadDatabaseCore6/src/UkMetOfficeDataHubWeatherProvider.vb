' Fetches a point forecast from the Met Office DataHub site-specific service for the station's
' latitude and longitude, and turns it into a WeatherReport made of text paragraphs with numeric
' temperature, wind and humidity fields. ReadFromSourceAsync is the entry point. It stores the
' settings, handles a missing API key, prepares the shared HttpClient and the text creator, and
' then calls GetWeatherReportFromGlobalSpotsAsync. That method picks the endpoint from
' ForecastPeriod, sends the request and parses the JSON. It calls ParseUnits to configure the text
' creator, deserializes each timeSeries entry into GlobalSpotHourly or GlobalSpotDaily, passes the
' list to the matching builder, and saves the raw JSON to a per-station file. The cached
' _WeatherReport is returned unchanged whenever a fetch yields nothing.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports WeatherResources = GaldeLio.MyriadDatabaseCore6.My.Resources.WeatherResources

''' <summary>
''' Keeps its last good report in _WeatherReport, so a failed or empty fetch still hands the caller
''' the previous forecast rather than nothing.
''' </summary>
Public Class UkMetOfficeDataHubWeatherProvider
    Implements IWeatherProvider
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Only the host part; the path and query are appended per request in
    ''' GetWeatherReportFromGlobalSpotsAsync.
    ''' </summary>
    Private Const API_HOST As String = "data.hub.api.metoffice.gov.uk"
    ''' <summary>
    ''' The {STATIONID} placeholder is replaced by the four-digit station key, so station 7 saves to
    ''' UKMetWeather-0007.txt.
    ''' </summary>
    Private Const WEATHER_FILENAME As String = "UKMetWeather-{STATIONID}.txt"

#Region "Properties"

    ''' <summary>
    ''' Raises PropertyChanged with the given property name; Overloads lets it sit beside any
    ''' inherited member of the same name.
    ''' </summary>
    Protected Friend Overloads Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Fixed key that identifies this provider through IWeatherProvider; ProviderLongCaption below
    ''' is the display text also used in error messages.
    ''' </summary>
    Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
        Get
            Return "UKMetOfficeDataHub"
        End Get
    End Property

    Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
        Get
            Return "UK Met Office DataHub"
        End Get
    End Property

    ''' <summary>
    ''' Interval reported through IWeatherProvider, so the refresh cadence is set here rather than
    ''' by the fetch code.
    ''' </summary>
    Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
        Get
            Return TimeSpan.FromMinutes(30)
        End Get
    End Property

#End Region

#Region "Fields"

    ''' <summary>
    ''' Last report handed out; replaced only by a placeholder (no API key) or a non-Nothing fetch
    ''' result.
    ''' </summary>
    Private _WeatherReport As WeatherReport
    ''' <summary>
    ''' Settings from the most recent ReadFromSourceAsync call; every builder and the unit logic
    ''' read them, so they must be set before any fetch.
    ''' </summary>
    Private _StationSettings As StationSettings
    ''' <summary>
    ''' Station id padded to four digits; used only to name the saved JSON file.
    ''' </summary>
    Private _StationIdKey As String
    ''' <summary>
    ''' Created once by EnsureHttpClient and reused for every request; creation is serialized by
    ''' _Lock.
    ''' </summary>
    Private _HttpClient As HttpClient
    Private _Lock As New Object
    Private _SilentMode As Boolean
    ''' <summary>
    ''' Created once in ReadFromSourceAsync and kept, so units set by ParseUnits persist between
    ''' fetches unless a later response supplies new ones.
    ''' </summary>
    Private _TextCreator As WeatherTextCreator
    ''' <summary>
    ''' Raw body of the last successful response; WriteWeatherFile saves exactly this text.
    ''' </summary>
    Private _WeatherJson As String
    ''' <summary>
    ''' Full path of the saved JSON, computed on the first write and reused afterwards for the life
    ''' of the instance.
    ''' </summary>
    Private _WeatherFile As String
    ''' <summary>
    ''' Parameter name to unit label, rebuilt from each response by ParseUnits.
    ''' </summary>
    Private _Units As Dictionary(Of String, String)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Saves the last response body as UTF-8 in the Stations folder; any failure is caught and
    ''' reported here, so a write error never loses the report already built.
    ''' </summary>
    Private Sub WriteWeatherFile()
        Try
            If _WeatherFile Is Nothing Then
                'use station-specific file
                _WeatherFile = Path.Combine(_StationSettings.MyriadDatabase.FileLocations.Stations, WEATHER_FILENAME.Replace("{STATIONID}", _StationIdKey))
            End If

            'save weather response to file
            File.WriteAllText(_WeatherFile, _WeatherJson, Encoding.UTF8)

            'find our file info
            Dim weatherFileInfo As New FileInfo(_WeatherFile)

        Catch ex As Exception
            ' The message carries the target path, which is Nothing only if building the path
            ' itself failed.
            ___BRDebug.ReportError($"writing {ProviderLongCaption} weather data to {_WeatherFile}", ex, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one paragraph per hourly or three-hourly spot whose local date falls in the
    ''' configured window; the caller passes the whole JSON root as featureCollection and
    ''' features[0] as feature.
    ''' </summary>
    Private Function GetWeatherReport_Hourly(featureCollection As JObject, feature As JObject, spots As List(Of GlobalSpotHourly)) As WeatherReport

        featureCollection = featureCollection

        Dim weatherReport As New WeatherReport With {
            .WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
        }

        ' The location name is present because the request asks for includeLocationName=true; it
        ' becomes part of the report headline.
        Dim locationName As String = CStr(feature.SelectToken("properties.location.name"))
        weatherReport.WeatherHeadline = $"Weather for {locationName} from UK Met Office"

        For Each spot In spots
            Dim weatherParagraph As New WeatherReport.WeatherParagraph

            ' If TryParse fails the value stays DateTime.MinValue, whose date fails the window
            ' test below, so an unparseable time silently drops that spot.
            Dim spotDateTime As DateTime = Nothing
            If DateTime.TryParse(spot.time, spotDateTime) Then
                ' Marking the result Local makes ToUniversalTime below treat it as local time when
                ' computing StartTimeUtc.
                spotDateTime = DateTime.SpecifyKind(spotDateTime, DateTimeKind.Local)
            End If

            ' Keeps dates from today up to DailyDaysAhead − 1 days ahead: with DailyDaysAhead = 3,
            ' the dates today, today+1 and today+2 pass (greater than yesterday, less than
            ' today+3); a value of 0 or less keeps nothing.
            If spotDateTime.Date > Now.Date.AddDays(-1) AndAlso spotDateTime.Date < Now.Date.AddDays(_StationSettings.Weather.UkMetOfficeSettings.DailyDaysAhead) Then
                ' The leading line break puts the body on a new line under the title;
                ' ReadFromSourceAsync trims it off when this paragraph becomes the headline.
                Dim sb As New StringBuilder
                sb.AppendLine()

                'set fields one at a time
                weatherParagraph.Title = $"Forecast for {spotDateTime.ToLongDateString()} {spotDateTime.ToShortTimeString()}:"

                'description
                Dim code As String = GetWeatherCodeDescription(CStr(spot.significantWeatherCode.Value))
                ' Unknown codes map to Nothing, so no description sentence is written for them.
                If code IsNot Nothing Then sb.Append(code & ".  ")

                'start time
                weatherParagraph.StartTimeUtc = spotDateTime.ToUniversalTime()

                'end time
                If _StationSettings.Weather.UkMetOfficeSettings.ForecastPeriod = UKMetOfficePeriodEnum.Hourly Then
                    ' An hourly spot covers one hour; every other period reaching this builder,
                    ' which in practice is three-hourly, covers three hours.
                    weatherParagraph.EndTimeUtc = weatherParagraph.StartTimeUtc.AddHours(1)
                Else
                    weatherParagraph.EndTimeUtc = weatherParagraph.StartTimeUtc.AddHours(3)
                End If

                ' The range wording needs both bounds; with only feels-like available the ElseIf
                ' branch below writes a shorter sentence.
                If spot.minScreenAirTemp.HasValue AndAlso spot.maxScreenAirTemp.HasValue Then
                    ' CInt rounds half to even, so 7.5 becomes 8 and 6.5 becomes 6, and the
                    ' equality test below compares these rounded values.
                    Dim t1 As Integer = CInt(spot.minScreenAirTemp.Value)
                    Dim t2 As Integer = CInt(spot.maxScreenAirTemp.Value)

                    weatherParagraph.MinTemperature = t1
                    weatherParagraph.MaxTemperature = t2

                    ' Equal rounded bounds, such as 6.4 and 6.2 (both 6), give the single-value
                    ' wording instead of a range.
                    If t1 <> t2 Then
                        sb.Append($"Temperature between {_TextCreator.ConvertTemperature(t1, 0)} and {_TextCreator.ConvertTemperature(t2, 0)}.")
                    Else
                        sb.Append($"Temperature of {_TextCreator.ConvertTemperature(t1, 0)}.")
                    End If

                    If spot.feelsLikeTemp.HasValue Then
                        ' Drops the trailing period so the feels-like clause continues the same
                        ' sentence: "Temperature between X and Y, feeling like Z."
                        sb.Remove(sb.Length - 1, 1)
                        sb.Append($", feeling like {_TextCreator.ConvertTemperature(spot.feelsLikeTemp.Value, 0)}.")
                        weatherParagraph.Temperature = CInt(spot.feelsLikeTemp.Value)
                    Else
                        ' Without feels-like, Temperature is the midpoint of the bounds: min 4.2
                        ' and max 9.6 give 6.9, stored as 7.
                        Dim adjustedTemp As Single = (spot.minScreenAirTemp.Value + spot.maxScreenAirTemp.Value) / 2
                        weatherParagraph.Temperature = CInt(adjustedTemp)
                    End If

                ElseIf spot.feelsLikeTemp.HasValue Then
                    ' Only feels-like is known, so neither MinTemperature nor MaxTemperature is
                    ' set for this spot.
                    sb.Append($"Temperature feeling like {_TextCreator.ConvertTemperature(spot.feelsLikeTemp.Value, 0)}.")
                    weatherParagraph.Temperature = CInt(spot.feelsLikeTemp.Value)
                End If
                ' The numeric temperature fields always keep the feed's values and are labelled
                ' Celsius whatever the WeatherUnits setting; only the text goes through
                ' ConvertTemperature.
                weatherParagraph.TemperatureUnits = TemperatureUnitEnum.Celsius

                ' A blank line separates the temperature sentence from the wind sentence.
                sb.AppendLine()
                sb.AppendLine()

                'wind direction in large angular amounts
                If spot.windDirectionFrom10m.HasValue Then
                    sb.Append("Wind direction is generally from the ")
                    ' Each compass point owns a 45° sector centred on it: 100° lies in 67.5–112.5
                    ' and reads East, and 350° falls to Case Else and reads North. Values below
                    ' 22.5, including any negative value, also read North.
                    Select Case spot.windDirectionFrom10m.Value
                        Case < 22.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionNorth)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionNorth
                        Case < 67.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionNorthEast)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionNorthEast
                        Case < 112.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionEast)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionEast
                        Case < 157.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionSouthEast)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionSouthEast
                        Case < 202.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionSouth)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionSouth
                        Case < 247.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionSouthWest)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionSouthWest
                        Case < 292.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionWest)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionWest
                        Case < 337.5
                            sb.Append(My.Resources.SmartInfoResources.DirectionNorthWest)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionNorthWest
                        Case Else
                            sb.Append(My.Resources.SmartInfoResources.DirectionNorth)
                            weatherParagraph.WindDirection = My.Resources.SmartInfoResources.DirectionNorth
                    End Select

                    'preceding direction text, append speed if available
                    If Not spot.windSpeed10m.HasValue Then
                        ' With no speed, the period closes the direction sentence; WindSpeed and
                        ' WindSpeedUnits stay unset.
                        sb.Append(".")
                    Else
                        ' The text goes through ConvertWindSpeed, while the numeric field goes
                        ' through LabelledWindSpeed so that it matches the units assigned on the
                        ' next line.
                        sb.Append($", with a speed of around {_TextCreator.ConvertWindSpeed(spot.windSpeed10m.Value, 0)}.")
                        weatherParagraph.WindSpeed = LabelledWindSpeed(spot.windSpeed10m.Value)
                        weatherParagraph.WindSpeedUnits = If(_StationSettings.Weather.UkMetOfficeSettings.WeatherUnits = StationSettings.WeatherUnitsEnum.Imperial, WindSpeedUnitEnum.MilesPerHour, WindSpeedUnitEnum.KilometersPerHour)
                    End If

                    'wind gusts?
                    If spot.windGustSpeed10m.HasValue Then sb.Append($"  Wind gusts of around {_TextCreator.ConvertWindSpeed(spot.windGustSpeed10m.Value, 0)}.")

                    ' The wind block is written only when a direction is present; a speed or gust
                    ' without a direction produces no wind text.
                    sb.AppendLine()
                End If

                'humidity
                If spot.screenRelativeHumidity.HasValue Then
                    ' The blank line is added only when humidity exists, so no empty line is left
                    ' at the end of the text.
                    sb.AppendLine()
                    ' Math.Round rounds half to even, so 72.5 shows as 72, the same value CInt
                    ' stores below.
                    sb.AppendLine($"Humidity will be around {Math.Round(spot.screenRelativeHumidity.Value)}%.")
                    weatherParagraph.Humidity = CInt(spot.screenRelativeHumidity.Value)
                End If

                ' The finished text carries the line breaks added above; ReadFromSourceAsync
                ' flattens it when it becomes the headline.
                weatherParagraph.Value = sb.ToString

                ' Paragraphs keep the feed's order, and the first one that passes the window later
                ' becomes the report headline.
                weatherReport.WeatherParagraphs.Add(weatherParagraph)
            End If
        Next

        Return weatherReport
    End Function

    ''' <summary>
    ''' Builds one paragraph per day in the window, with a daytime section and then an overnight
    ''' section in the same text; all sentence wording comes from _TextCreator.
    ''' </summary>
    Private Function GetWeatherReport_Daily(featureCollection As JObject, feature As JObject, spots As List(Of GlobalSpotDaily)) As WeatherReport

        featureCollection = featureCollection

        Dim weatherReport As New WeatherReport With {
            .WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
        }

        Dim locationName As String = CStr(feature.SelectToken("properties.location.name"))
        weatherReport.WeatherHeadline = $"Weather for {locationName} from UK Met Office"

        For Each spot In spots
            Dim weatherParagraph As New WeatherReport.WeatherParagraph

            Dim spotDateTime As DateTime = Nothing
            ' Same parse rule as the hourly builder: a failed parse leaves MinValue, and the
            ' window test drops that day.
            If DateTime.TryParse(spot.Time, spotDateTime) Then
                spotDateTime = DateTime.SpecifyKind(spotDateTime, DateTimeKind.Local)
            End If

            ' Same window as the hourly builder: DailyDaysAhead = 2 keeps today and tomorrow only.
            If spotDateTime.Date > Now.Date.AddDays(-1) AndAlso spotDateTime.Date < Now.Date.AddDays(_StationSettings.Weather.UkMetOfficeSettings.DailyDaysAhead) Then

                ' Each paragraph spans exactly one day from the spot's start time.
                weatherParagraph.Title = $"Forecast for {spotDateTime.ToLongDateString()}"

                'start time
                weatherParagraph.StartTimeUtc = spotDateTime.ToUniversalTime()

                'end time
                weatherParagraph.EndTimeUtc = weatherParagraph.StartTimeUtc.AddDays(1)

                weatherParagraph.TemperatureUnits = TemperatureUnitEnum.Celsius
                ' Wind units are set even when no wind sentence follows, matching what
                ' LabelledWindSpeed would return.
                weatherParagraph.WindSpeedUnits = If(_StationSettings.Weather.UkMetOfficeSettings.WeatherUnits = StationSettings.WeatherUnitsEnum.Imperial, WindSpeedUnitEnum.MilesPerHour, WindSpeedUnitEnum.KilometersPerHour)

                Dim sb As New StringBuilder
                ' Kept nullable so a missing feed value reaches GetTemperature as Nothing rather
                ' than as zero.
                Dim dayMinTemp As Single? = Nothing
                Dim dayMaxTemp As Single? = Nothing
                Dim dayTemp As Single? = Nothing

                'conditions
                sb.AppendLine()
                sb.AppendLine("Daytime Forecast: ")
                sb.AppendLine()

                'description
                Dim code As String = GetWeatherCodeDescription(If(spot.DaySignificantWeatherCode.HasValue, CStr(spot.DaySignificantWeatherCode.Value), "NA"))
                If code IsNot Nothing Then sb.Append(code & ".  ")

                'temperature
                If spot.DayLowerBoundMinTemp.HasValue Then
                    ' For the minimum, the lower bound is preferred and the upper bound is the
                    ' fallback.
                    dayMinTemp = spot.DayLowerBoundMinTemp
                ElseIf spot.DayUpperBoundMinTemp.HasValue Then
                    dayMinTemp = spot.DayUpperBoundMinTemp
                End If

                If spot.DayUpperBoundMaxTemp.HasValue Then
                    ' For the maximum, the upper bound is preferred, so the range is as wide as
                    ' the data allows: a lower-bound min of 3 and an upper-bound max of 12 give 3
                    ' to 12.
                    dayMaxTemp = spot.DayUpperBoundMaxTemp
                ElseIf spot.DayLowerBoundMaxTemp.HasValue Then
                    dayMaxTemp = spot.DayLowerBoundMaxTemp
                End If

                If spot.DayLowerBoundMinFeelsLikeTemp.HasValue AndAlso spot.DayUpperBoundMaxFeelsLikeTemp.HasValue Then
                    ' Feels-like is the midpoint of the outer feels-like bounds when both exist: 2
                    ' and 10 give 6. With one bound, that value is used as is.
                    dayTemp = (spot.DayLowerBoundMinFeelsLikeTemp.Value + spot.DayUpperBoundMaxFeelsLikeTemp.Value) / 2
                ElseIf spot.DayLowerBoundMinFeelsLikeTemp.HasValue Then
                    dayTemp = spot.DayLowerBoundMinFeelsLikeTemp.Value
                ElseIf spot.DayUpperBoundMaxFeelsLikeTemp.HasValue Then
                    dayTemp = spot.DayUpperBoundMaxFeelsLikeTemp.Value
                End If

                ' A Nothing result writes no temperature line and leaves every temperature field
                ' of the paragraph unset.
                Dim s As String = _TextCreator.GetTemperature(dayMinTemp, dayMaxTemp, dayTemp)
                If s IsNot Nothing Then
                    sb.AppendLine(s)

                    ' Feels-like takes priority and sets only Temperature. Otherwise the min/max
                    ' midpoint is used: 3 and 12 give 7.5, which CInt stores as 8. Otherwise
                    ' whichever single bound exists supplies both its own field and Temperature.
                    If dayTemp.HasValue Then
                        weatherParagraph.Temperature = CInt(dayTemp.Value)
                    ElseIf dayMinTemp.HasValue AndAlso dayMaxTemp.HasValue Then
                        weatherParagraph.MinTemperature = CInt(dayMinTemp.Value)
                        weatherParagraph.MaxTemperature = CInt(dayMaxTemp.Value)
                        weatherParagraph.Temperature = CInt((dayMinTemp.Value + dayMaxTemp.Value) / 2)
                    ElseIf dayMinTemp.HasValue Then
                        weatherParagraph.MinTemperature = CInt(dayMinTemp.Value)
                        weatherParagraph.Temperature = CInt(dayMinTemp.Value)
                    ElseIf dayMaxTemp.HasValue Then
                        weatherParagraph.MaxTemperature = CInt(dayMaxTemp.Value)
                        weatherParagraph.Temperature = CInt(dayMaxTemp.Value)
                    End If

                End If

                'wind
                s = _TextCreator.GetWind(spot.Midday10MWindDirection, spot.Midday10MWindSpeed, spot.Midday10MWindGust)
                ' Numeric wind fields are filled only when GetWind produced text, so a paragraph
                ' never holds wind numbers without a wind sentence.
                If s IsNot Nothing Then
                    sb.AppendLine(s)
                    If spot.Midday10MWindSpeed.HasValue Then weatherParagraph.WindSpeed = LabelledWindSpeed(spot.Midday10MWindSpeed.Value)
                    ' Here direction naming is delegated to _TextCreator, whereas the hourly
                    ' builder maps sectors itself.
                    If spot.Midday10MWindDirection.HasValue Then weatherParagraph.WindDirection = _TextCreator.DirectionNameFromAngle(spot.Midday10MWindDirection.Value)
                End If

                'humidity
                s = _TextCreator.GetHumidity(spot.MiddayRelativeHumidity)
                If s IsNot Nothing Then
                    sb.AppendLine(s)
                    ' Reads .Value only after GetHumidity returned text; this relies on
                    ' GetHumidity returning Nothing when the midday humidity is missing.
                    weatherParagraph.Humidity = CInt(spot.MiddayRelativeHumidity.Value)
                End If

                'visibility
                s = _TextCreator.GetVisibility(spot.MiddayVisibility)
                ' Visibility, rain and snow add text only; none of them sets a numeric paragraph
                ' field.
                If s IsNot Nothing Then sb.AppendLine(s)

                'rain
                s = _TextCreator.GetRainProbability(spot.DayProbabilityOfRain, spot.DayProbabilityOfHeavyRain)
                ' Rain and heavy-rain chances are passed together so one sentence can cover both.
                If s IsNot Nothing Then sb.AppendLine(s)

                'snow
                s = _TextCreator.GetSnowProbability(spot.DayProbabilityOfSnow, spot.DayProbabilityOfHeavySnow)
                If s IsNot Nothing Then sb.AppendLine(s)


                'OVERNIGHT
                'conditions
                sb.AppendLine()
                ' The overnight section is appended to the same paragraph, after a blank line and
                ' its own heading.
                sb.AppendLine("Overnight Forecast: ")
                sb.AppendLine()

                Dim nightMinTemp As Single? = Nothing
                Dim nightMaxTemp As Single? = Nothing
                Dim nightTemp As Single? = Nothing
                'description
                code = GetWeatherCodeDescription(If(spot.NightSignificantWeatherCode.HasValue, CStr(spot.NightSignificantWeatherCode.Value), "NA"))
                If code IsNot Nothing Then sb.Append(code & ".  ")

                'temperature
                If spot.NightLowerBoundMinTemp.HasValue Then
                    ' Same fallbacks as the daytime code: lower bound first for the minimum, upper
                    ' bound first for the maximum.
                    nightMinTemp = spot.NightLowerBoundMinTemp
                ElseIf spot.NightUpperBoundMinTemp.HasValue Then
                    nightMinTemp = spot.NightUpperBoundMinTemp
                End If

                If spot.NightUpperBoundMaxTemp.HasValue Then
                    nightMaxTemp = spot.NightUpperBoundMaxTemp
                ElseIf spot.NightLowerBoundMaxTemp.HasValue Then
                    nightMaxTemp = spot.NightLowerBoundMaxTemp
                End If

                If spot.NightLowerBoundMinFeelsLikeTemp.HasValue AndAlso spot.NightUpperBoundMaxFeelsLikeTemp.HasValue Then
                    ' Same midpoint rule as the daytime code: night feels-like bounds of −1 and 5
                    ' give 2.
                    nightTemp = (spot.NightLowerBoundMinFeelsLikeTemp.Value + spot.NightUpperBoundMaxFeelsLikeTemp.Value) / 2
                ElseIf spot.NightLowerBoundMinFeelsLikeTemp.HasValue Then
                    nightTemp = spot.NightLowerBoundMinFeelsLikeTemp.Value
                ElseIf spot.NightUpperBoundMaxFeelsLikeTemp.HasValue Then
                    nightTemp = spot.NightUpperBoundMaxFeelsLikeTemp.Value
                End If

                s = _TextCreator.GetTemperature(nightMinTemp, nightMaxTemp, nightTemp)
                If s IsNot Nothing Then
                    sb.AppendLine(s)

                    If nightTemp.HasValue Then
                        ' This runs after the daytime block, so any field set here replaces the
                        ' daytime value on the same paragraph; fields the night section leaves
                        ' unset keep their daytime values.
                        weatherParagraph.Temperature = CInt(nightTemp.Value)
                    ElseIf nightMinTemp.HasValue AndAlso nightMaxTemp.HasValue Then
                        weatherParagraph.MinTemperature = CInt(nightMinTemp.Value)
                        weatherParagraph.MaxTemperature = CInt(nightMaxTemp.Value)
                        weatherParagraph.Temperature = CInt((nightMinTemp.Value + nightMaxTemp.Value) / 2)
                    ElseIf nightMinTemp.HasValue Then
                        weatherParagraph.MinTemperature = CInt(nightMinTemp.Value)
                        weatherParagraph.Temperature = CInt(nightMinTemp.Value)
                    ElseIf nightMaxTemp.HasValue Then
                        weatherParagraph.MaxTemperature = CInt(nightMaxTemp.Value)
                        weatherParagraph.Temperature = CInt(nightMaxTemp.Value)
                    End If

                End If

                'wind
                s = _TextCreator.GetWind(spot.Midnight10MWindDirection, spot.Midnight10MWindSpeed, spot.Midnight10MWindGust)
                If s IsNot Nothing Then
                    sb.AppendLine(s)
                    ' Midnight wind replaces the midday wind fields under the same rule, but only
                    ' when GetWind returned text.
                    If spot.Midnight10MWindSpeed.HasValue Then weatherParagraph.WindSpeed = LabelledWindSpeed(spot.Midnight10MWindSpeed.Value)
                    If spot.Midnight10MWindDirection.HasValue Then weatherParagraph.WindDirection = _TextCreator.DirectionNameFromAngle(spot.Midnight10MWindDirection.Value)
                End If

                'humidity
                s = _TextCreator.GetHumidity(spot.MidnightRelativeHumidity)
                If s IsNot Nothing Then
                    sb.AppendLine(s)
                    ' As in the daytime section, .Value is read only once GetHumidity has returned
                    ' text.
                    weatherParagraph.Humidity = CInt(spot.MidnightRelativeHumidity.Value)
                End If

                'visibility
                s = _TextCreator.GetVisibility(spot.MidnightVisibility)
                If s IsNot Nothing Then sb.AppendLine(s)

                'rain
                s = _TextCreator.GetRainProbability(spot.NightProbabilityOfRain, spot.NightProbabilityOfHeavyRain)
                If s IsNot Nothing Then sb.AppendLine(s)

                'snow
                s = _TextCreator.GetSnowProbability(spot.NightProbabilityOfSnow, spot.NightProbabilityOfHeavySnow)
                If s IsNot Nothing Then sb.AppendLine(s)


                ' The combined day and night text becomes the paragraph body.
                weatherParagraph.Value = sb.ToString

                ' At most one paragraph per daily spot, in feed order.
                weatherReport.WeatherParagraphs.Add(weatherParagraph)
            End If
        Next

        ' A report with no paragraphs is still returned when every day falls outside the window.
        Return weatherReport
    End Function

    ''' <summary>
    ''' Reads the response's "parameters" array, whose elements are objects keyed by parameter name,
    ''' each holding unit.label. Builds _Units from them, passes it to _TextCreator, and then
    ''' applies the station's unit preference.
    ''' </summary>
    Private Sub ParseUnits(featureCollection As JObject)
        Dim parameters As JToken = featureCollection.SelectToken("parameters")
        _Units = New Dictionary(Of String, String)(parameters.Count())

        If parameters.Any Then
            For Each parameter As JObject In parameters
                For Each parameterProperty As KeyValuePair(Of String, JToken) In parameter
                    Dim key As String = parameterProperty.Key
                    Dim value As String = parameterProperty.Value.SelectToken("unit.label")?.ToString
                    ' In VB, "> """ is false for both Nothing and the empty string, so either case
                    ' is skipped. A parameter name repeated across entries makes Dictionary.Add
                    ' throw, which aborts the fetch in the caller's catch.
                    If key > "" AndAlso value > "" Then _Units.Add(key, value)
                Next
            Next

            ' Skipped when the array is empty, so _TextCreator keeps units from an earlier
            ' response.
            _TextCreator.SetUnits(_Units)
        End If

        ' Runs even when no units were parsed, so a change to WeatherUnits in settings takes
        ' effect on the next fetch.
        _TextCreator.WeatherUnits = _StationSettings.Weather.UkMetOfficeSettings.WeatherUnits
    End Sub

    ''' <summary>
    ''' Creates the shared client at most once; the check sits inside the lock, so concurrent first
    ''' calls cannot build two clients.
    ''' </summary>
    Private Sub EnsureHttpClient()
        SyncLock _Lock
            If _HttpClient IsNot Nothing Then Return

            'Init HttpClient
            Dim clientHandler As New HttpClientHandler
            ' Lets the server send gzip or deflate bodies, which the handler unpacks before
            ' ReadAsStringAsync sees them.
            clientHandler.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            clientHandler.ServerCertificateCustomValidationCallback = AddressOf ValidateServer

            _HttpClient = New HttpClient(clientHandler)
            ' A request slower than 10 seconds throws, the caller's outer catch logs it, and
            ' ReadFromSourceAsync keeps the previous report.
            _HttpClient.Timeout = TimeSpan.FromSeconds(10)
            ' TryAddWithoutValidation adds the header without format checks and returns False
            ' instead of throwing.
            _HttpClient.DefaultRequestHeaders.TryAddWithoutValidation("User-Agent", "MyriadPlayout/6")
        End SyncLock
    End Sub

    ''' <summary>
    ''' TLS callback: any SslPolicyErrors value other than None is logged with the host and error
    ''' flags, and the connection is refused; otherwise the certificate is accepted.
    ''' </summary>
    Private Shared Function ValidateServer(message As HttpRequestMessage, certificate As X509Certificate2, chain As X509Chain, errors As SslPolicyErrors) As Boolean
        If errors <> SslPolicyErrors.None Then
            ___BRDebug.Append2(DebugMode.All, String.Format(My.Resources.DatabaseResources.ServerCertificateErrorOccurredWhileReadingWeatherDataFrom0ColonText, If(message.RequestUri.Host, ""), errors))

            Return False
        End If

        If message?.RequestUri IsNot Nothing Then
            Dim isWeatherHost As Boolean = String.Equals(message.RequestUri.Host, API_HOST, StringComparison.InvariantCultureIgnoreCase)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Converts a feed wind speed to the unit the paragraphs are labelled with: mph for imperial,
    ''' km/h otherwise. CInt rounds halves to even, so 12.5 gives 12.
    ''' </summary>
    Private Function LabelledWindSpeed(speed As Single) As Integer
        ' Both branches go through mph, so each output unit has a single conversion path from
        ' either source unit.
        Dim mph As Single = If(_TextCreator.SourceWindSpeedUnits = WindSpeedUnitEnum.MilesPerHour, speed, _TextCreator.ConvertMetresPerSecondToMph(speed))
        Return CInt(If(_StationSettings.Weather.UkMetOfficeSettings.WeatherUnits = StationSettings.WeatherUnitsEnum.Imperial, mph, _TextCreator.ConvertMphToKph(mph)))
    End Function

    ''' <summary>
    ''' Maps a significant-weather code, as text, to a localized description. "NA", any code above
    ''' 30 and any non-numeric or decimal text such as "7.5" return Nothing, so callers must pass
    ''' whole-number strings like "7".
    ''' </summary>
    Public Function GetWeatherCodeDescription(code As String) As String
        Select Case code
            Case "NA" : Return Nothing
            Case "0" : Return WeatherResources.ClearNightText
            Case "1" : Return WeatherResources.SunnyDayText
            Case "2" : Return WeatherResources.PartlyCloudyNightText
            Case "3" : Return WeatherResources.PartlyCloudyDayText
            Case "4" : Return WeatherResources.NotUsedText
            Case "5" : Return WeatherResources.MistText
            Case "6" : Return WeatherResources.FogText
            Case "7" : Return WeatherResources.CloudyText
            Case "8" : Return WeatherResources.OvercastText
            Case "9" : Return WeatherResources.LightRainShowerNightText
            Case "10" : Return WeatherResources.LightRainShowerDayText
            Case "11" : Return WeatherResources.DrizzleText
            Case "12" : Return WeatherResources.LightRainText
            Case "13" : Return WeatherResources.HeavyRainShowerNightText
            Case "14" : Return WeatherResources.HeavyRainShowerDayText
            Case "15" : Return WeatherResources.HeavyRainText
            Case "16" : Return WeatherResources.SleetShowerNightText
            Case "17" : Return WeatherResources.SleetShowerDayText
            Case "18" : Return WeatherResources.SleetText
            Case "19" : Return WeatherResources.HailShowerNightText
            Case "20" : Return WeatherResources.HailShowerDayText
            Case "21" : Return WeatherResources.HailText
            Case "22" : Return WeatherResources.LightSnowShowerNightText
            Case "23" : Return WeatherResources.LightSnowShowerDayText
            Case "24" : Return WeatherResources.LightSnowText
            Case "25" : Return WeatherResources.HeavySnowShowerNightText
            Case "26" : Return WeatherResources.HeavySnowShowerDayText
            Case "27" : Return WeatherResources.HeavySnowText
            Case "28" : Return WeatherResources.ThunderShowerNightText
            Case "29" : Return WeatherResources.ThunderShowerDayText
            Case "30" : Return WeatherResources.ThunderText
            Case Else : Return Nothing
        End Select
    End Function

#End Region

#Region "Response Classes"

    ''' <summary>
    ''' Target type for JToken.ToObject on each hourly or three-hourly timeSeries entry. Newtonsoft
    ''' matches JSON names to these fields ignoring case, and absent values stay Nothing.
    ''' </summary>
    Private Class GlobalSpotHourly
        'required =============================================================================
        'a sortable string of the UTC date and time this spot is representing
        Public time As String

        'required and daily max ==============================================================================
        Public maxScreenAirTemp As Single?
        ''' <summary>
        ''' Both min and max must be present for the hourly builder to write a temperature range.
        ''' </summary>
        Public minScreenAirTemp As Single?

        Public max10mWindGust As Single?

        'required ============================================================================
        Public significantWeatherCode As Integer?
        Public totalPrecipAmount As Single?
        Public totalSnowAmount As Single?

        '(Optional for daily)
        Public windSpeed10m As Single?

        '(Optional for daily)
        Public windDirectionFrom10m As Single?

        '(Optional for daily)
        Public windGustSpeed10m As Single?

        Public visibility As Single?
        Public mslp As Single?
        ''' <summary>
        ''' Relative humidity in percent, rounded for both the text and the numeric field.
        ''' </summary>
        Public screenRelativeHumidity As Single?
        ''' <summary>
        ''' When present, this takes priority over the min/max midpoint for the paragraph's
        ''' Temperature.
        ''' </summary>
        Public feelsLikeTemp As Single?
        Public uvIndex As Single?

        'Optional extended probabilities ===========================================================================
        Public probOfPrecipitation As Single?
        Public probOfSnow As Single?
        Public probOfHeavySnow As Single?
        Public probOfRain As Single?
        Public probOfHeavyRain As Single?
        Public probOfHail As Single?
        Public probOfSferics As Single?

    End Class
    ''' <summary>
    ''' Target type for each daily timeSeries entry. Field names are matched to JSON properties
    ''' ignoring case, so a property spelled midday10MWindSpeed fills Midday10MWindSpeed.
    ''' </summary>
    Public Class GlobalSpotDaily
        'e.g. 02/03/2023 05:00:00 UTC
        Public Time As String

        ''' <summary>
        ''' The midday values feed the daytime section and the midnight values feed the overnight
        ''' section of the same paragraph.
        ''' </summary>
        Public Midday10MWindSpeed As Single?
        Public Midnight10MWindSpeed As Single?

        Public Midday10MWindDirection As Single?
        Public Midnight10MWindDirection As Single?

        Public Midday10MWindGust As Single?
        Public Midnight10MWindGust As Single?

        Public MiddayVisibility As Single?
        Public MidnightVisibility As Single?

        Public MiddayRelativeHumidity As Single?
        Public MidnightRelativeHumidity As Single?

        Public MiddayMslp As Single?
        Public MidnightMslp As Single?

        'day significant weather code
        Public DaySignificantWeatherCode As Single?

        'evening code
        Public NightSignificantWeatherCode As Single?

        Public DayMaxScreenTemperature As Single?
        Public NightMinScreenTemperature As Single?

        'upper and lower bounds, more optimal

        Public DayLowerBoundMinTemp As Single?
        ''' <summary>
        ''' The builder reads the min bounds lower-first and the max bounds upper-first.
        ''' </summary>
        Public DayUpperBoundMinTemp As Single?
        Public DayLowerBoundMaxTemp As Single?
        Public DayUpperBoundMaxTemp As Single?
        Public NightLowerBoundMinTemp As Single?
        Public NightUpperBoundMinTemp As Single?
        Public NightLowerBoundMaxTemp As Single?
        Public NightUpperBoundMaxTemp As Single?

        Public NightMinFeelsLikeTemp As Single?
        Public NightMaxFeelsLikeTemp As Single?
        ''' <summary>
        ''' Only the lower-bound-min and upper-bound-max feels-like pairs are read by the daily
        ''' builder.
        ''' </summary>
        Public DayLowerBoundMinFeelsLikeTemp As Single?
        Public DayUpperBoundMinFeelsLikeTemp As Single?
        Public DayLowerBoundMaxFeelsLikeTemp As Single?
        Public DayUpperBoundMaxFeelsLikeTemp As Single?
        Public NightLowerBoundMinFeelsLikeTemp As Single?
        Public NightUpperBoundMinFeelsLikeTemp As Single?
        Public NightLowerBoundMaxFeelsLikeTemp As Single?
        Public NightUpperBoundMaxFeelsLikeTemp As Single?

        Public DayProbabilityOfPrecipitation As Single?
        ''' <summary>
        ''' Snow and heavy-snow chances go together to GetSnowProbability; rain and heavy rain go to
        ''' GetRainProbability.
        ''' </summary>
        Public DayProbabilityOfSnow As Single?
        Public DayProbabilityOfHeavySnow As Single?
        Public DayProbabilityOfRain As Single?
        Public DayProbabilityOfHeavyRain As Single?
        Public DayProbabilityOfHail As Single?
        Public DayProbabilityOfSferics As Single?

        Public NightProbabilityOfPrecipitation As Single?
        Public NightProbabilityOfSnow As Single?
        Public NightProbabilityOfHeavySnow As Single?
        Public NightProbabilityOfRain As Single?
        Public NightProbabilityOfHeavyRain As Single?
        Public NightProbabilityOfHail As Single?
        Public NightProbabilityOfSferics As Single?

    End Class

#End Region

#Region "MAIN READ METHOD"

    ''' <summary>
    ''' Entry point for each refresh. It always returns a report: the placeholder when no API key is
    ''' set, a newly built report on success, or the cached one when the fetch yields Nothing.
    ''' </summary>
    Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
        Await Task.CompletedTask

        'copy settings
        _StationSettings = settings

        ' Guarantees a non-Nothing object to return even on the first call.
        If _WeatherReport Is Nothing Then _WeatherReport = New WeatherReport()

        ' Without settings no fetch is attempted and the cached report comes back unchanged.
        If _StationSettings Is Nothing Then Return _WeatherReport

        ' "D4" pads with zeros, so station 42 gives "0042" for the file name.
        _StationIdKey = _StationSettings.StationId.ToString("D4")

        ' A missing key replaces the cache with a one-paragraph prompt and makes no network call;
        ' the prompt remains until a later fetch succeeds.
        If String.IsNullOrWhiteSpace(_StationSettings.Weather.UkMetOfficeSettings.DataHubApiKey) Then
            _WeatherReport = New WeatherReport With {
                .WeatherHeadline = "(Enter your Met Office DataHub API Key in 'Station Settings')"
            }
            _WeatherReport.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
            _WeatherReport.WeatherParagraphs.Add(New WeatherReport.WeatherParagraph With {.Title = _WeatherReport.WeatherHeadline, .Value = "You must enter a UK Met Office Weather DataHub API Key in 'Station Settings' on the 'SmartInfo' tab to use this service."})
            Return _WeatherReport
        End If

        _SilentMode = silentMode

        ' Must run before the fetch, which sends through _HttpClient.
        EnsureHttpClient()

        ' Created once and kept, so units parsed from earlier responses carry over.
        If _TextCreator Is Nothing Then
            _TextCreator = New WeatherTextCreator
        End If

        Dim weatherReport As WeatherReport = Await GetWeatherReportFromGlobalSpotsAsync(_StationSettings.InternetServices.LocationLatitude, _StationSettings.InternetServices.LocationLongitude, _StationSettings.Weather.UkMetOfficeSettings.DataHubApiKey)
        ' Nothing means the endpoint was not chosen or the request or parsing failed; the previous
        ' report and its timestamp are then kept.
        If weatherReport IsNot Nothing Then
            _WeatherReport = weatherReport

            'update station headline:
            If _WeatherReport.WeatherParagraphs.Any Then
                ' The first paragraph is the earliest spot in the window, so it describes the
                ' current period.
                Dim wp As WeatherReport.WeatherParagraph = _WeatherReport.WeatherParagraphs.First

                ' The headline is the first paragraph's text flattened to one line; the builders'
                ' leading line break becomes a space and Trim removes it. On the error path this
                ' paragraph holds the raw response body.
                _WeatherReport.WeatherHeadline = wp.Value.Replace(vbCrLf, " ").Trim
                If wp.Temperature.HasValue Then _WeatherReport.WeatherTemperature = wp.Temperature.Value
                If wp.MinTemperature.HasValue Then _WeatherReport.WeatherTemperatureMin = wp.MinTemperature.Value
                If wp.MaxTemperature.HasValue Then _WeatherReport.WeatherTemperatureMax = wp.MaxTemperature.Value
            End If

            ' Stamped only when a new report was accepted.
            _WeatherReport.WeatherLastUpdated = Now
        End If

        Return _WeatherReport
    End Function


    ''' <summary>
    ''' Returns a built report, an error report holding the response body when reading or parsing
    ''' fails, or Nothing when the period is unknown, the request fails, or no timeSeries entries
    ''' exist.
    ''' </summary>
    Private Async Function GetWeatherReportFromGlobalSpotsAsync(lat As Double, lon As Double, apiKey As String) As Task(Of WeatherReport)

        Dim weatherReportFromSpots As WeatherReport
        Dim responseData As String = ""

        Dim requestEndpoint As String = "https://"
        ' The endpoint path follows ForecastPeriod; an unrecognized value returns Nothing before
        ' any request is made.
        Select Case _StationSettings.Weather.UkMetOfficeSettings.ForecastPeriod
            Case UKMetOfficePeriodEnum.Hourly : requestEndpoint &= $"{API_HOST}/sitespecific/v0/point/hourly"
            Case UKMetOfficePeriodEnum.ThreeHourly : requestEndpoint &= $"{API_HOST}/sitespecific/v0/point/three-hourly"
            Case UKMetOfficePeriodEnum.Daily : requestEndpoint &= $"{API_HOST}/sitespecific/v0/point/daily"
            Case Else : Return Nothing
        End Select

        ' Invariant culture keeps '.' as the decimal separator, so 51.5 is sent as 51.5 and not
        ' 51,5 under comma-decimal cultures.
        requestEndpoint &= String.Format(CultureInfo.InvariantCulture, "?latitude={0}&longitude={1}&includeLocationName=true&dataSource=BD1", lat, lon)

        Dim json As JObject = Nothing
        Dim featureCollection As JObject = Nothing
        Dim errReportOut As WeatherReport = Nothing

        Try
            Using request As New HttpRequestMessage(HttpMethod.Get, requestEndpoint)
                ' The key is added to each request rather than to the shared client, so a key
                ' changed in settings is used on the next call.
                request.Headers.Add("apikey", apiKey)

                ' ResponseContentRead buffers the whole body, which allows the content to be read
                ' twice below.
                Using response As HttpResponseMessage = Await _HttpClient.SendAsync(request, HttpCompletionOption.ResponseContentRead)
                    Try
                        ' The body is read before the status check, so the text of an error
                        ' response is still available for the error report.
                        responseData = Await response.Content.ReadAsStringAsync()

                        ' A non-success status throws here and lands in the inner catch, which
                        ' turns the server's body into the report.
                        response.EnsureSuccessStatusCode()

                        _WeatherJson = Await response.Content.ReadAsStringAsync()

                        'serialize to object
                        json = JsonConvert.DeserializeObject(_WeatherJson)

                        'capture the location
                        featureCollection = json.SelectToken("features[0]")

                    Catch readEx As Exception
                        'report the response text instead
                        errReportOut = New WeatherReport
                        ' The error report has a single untitled paragraph whose Value is the raw
                        ' response text; featureCollection stays Nothing, so none of the steps
                        ' below run.
                        errReportOut.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
                        weatherReportFromSpots = errReportOut
                        weatherReportFromSpots.WeatherParagraphs.Add(New WeatherReport.WeatherParagraph With {.Value = responseData})
                    End Try
                End Using
            End Using    'applies to http request message

            ' Set only when the JSON parsed and features[0] exists.
            If featureCollection IsNot Nothing Then
                ' Must run before the builders, since their sentence text depends on the units and
                ' WeatherUnits given to _TextCreator here.
                ParseUnits(json)

                Dim timeSeries As JArray = featureCollection.SelectToken("properties.timeSeries")
                Dim timeSeriesCount As Integer = timeSeries.Count

                ' An empty series builds nothing and writes no file, so the method returns Nothing
                ' and the caller keeps its cached report.
                If timeSeriesCount > 0 Then
                    Select Case _StationSettings.Weather.UkMetOfficeSettings.ForecastPeriod 'must be hourly or daily
                        Case UKMetOfficePeriodEnum.Hourly, UKMetOfficePeriodEnum.ThreeHourly

                            ' The Lazy list is created only when the first entry is added, so
                            ' IsValueCreated below means at least one spot was deserialized.
                            Dim globalSpotHourlyList As New Lazy(Of List(Of GlobalSpotHourly))(Function() New List(Of GlobalSpotHourly)(timeSeriesCount))

                            For Each moObj In timeSeries
                                Dim globalSpotHourly = moObj.ToObject(GetType(GlobalSpotHourly))
                                If globalSpotHourly IsNot Nothing Then
                                    globalSpotHourlyList.Value.Add(globalSpotHourly)
                                End If
                            Next

                            ' The hourly builder also serves three-hourly data; only the paragraph
                            ' length differs.
                            If globalSpotHourlyList.IsValueCreated Then weatherReportFromSpots = GetWeatherReport_Hourly(json, featureCollection, globalSpotHourlyList.Value)
                        Case UKMetOfficePeriodEnum.Daily

                            Dim globalSpotDailyList As New Lazy(Of List(Of GlobalSpotDaily))(Function() New List(Of GlobalSpotDaily)(timeSeriesCount))

                            For Each moObj In timeSeries
                                Dim globalSpotDaily = moObj.ToObject(GetType(GlobalSpotDaily))
                                If globalSpotDaily IsNot Nothing Then
                                    globalSpotDailyList.Value.Add(globalSpotDaily)
                                End If
                            Next

                            ' Daily data goes to the builder that writes day and overnight
                            ' sections.
                            If globalSpotDailyList.IsValueCreated Then weatherReportFromSpots = GetWeatherReport_Daily(json, featureCollection, globalSpotDailyList.Value)
                    End Select

                    ' Writes the raw JSON whenever the series had entries, even if no spot fell
                    ' inside the date window.
                    WriteWeatherFile()

                End If
            End If

        Catch ex As Exception
            'handle previously trapped exceptions
            ___BRDebug.AppendException2(ex)
        End Try

        ' Any exception caught by the outer handler is logged, and this returns whatever was
        ' assigned before it, usually Nothing.
        Return weatherReportFromSpots
    End Function

#End Region

End Class
