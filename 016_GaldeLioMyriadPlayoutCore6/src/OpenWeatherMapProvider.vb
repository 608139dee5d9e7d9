' Builds a WeatherReport from OpenWeatherMap's XML API for the station's coordinates, giving
' either current conditions or a five-day forecast. ReadFromSourceAsync checks the station
' settings, builds the query URL, downloads the response with HttpClient and parses it on a worker
' thread. It then turns the XML elements into titled paragraphs and a one-line headline. Every
' WeatherReport is created through the WPF application's dispatcher, so Application.Current must
' exist and its dispatcher must be processing work. Failures during the fetch or build become a
' one-paragraph report instead of an exception, while settings it cannot serve give Nothing.
Imports System.Net.Http
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Xml
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo.Weather
Imports Newtonsoft.Json
Imports System.ComponentModel

''' <summary>
''' This class fetches the weather report using OpenWeatherMaps
''' </summary>
Public Class OpenWeatherMapProvider
    Implements IWeatherProvider
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Base addresses for current conditions and the forecast; each ends in "?" so the query
    ''' parameters can be appended straight after it.
    ''' </summary>
    Const REQUEST_URI_ONE_DAY As String = "http://api.openweathermap.org/data/2.5/weather?"
    Const REQUEST_URI_FIVE_DAY = "http://api.openweathermap.org/data/2.5/forecast?"
    ''' <summary>
    ''' Raises PropertyChanged with the given property name and this instance as sender.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Fixed at construction and exposed only through the read-only properties below.
    ''' </summary>
    Private _ProviderReference As String = "OpenWeatherMap.org"
    Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
        Get
            Return _ProviderReference
        End Get
    End Property

    Private _ProviderLongCaption As String = "OpenWeatherMap.org"
    Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
        Get
            Return _ProviderLongCaption
        End Get
    End Property

    Private _ProviderShortCaption As String = "Weather"
    Public ReadOnly Property ProviderShortCaption As String Implements IWeatherProvider.ProviderShortCaption
        Get
            Return _ProviderShortCaption
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when weather settings are missing, another provider is selected, or the
    ''' period is neither one day nor five days. A blank key or any failure inside the Try gives a
    ''' report whose headline and only paragraph explain the problem.
    ''' </summary>
    Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
        'Test if we have an API key
        If settings?.Weather Is Nothing OrElse settings.Weather.Provider <> StationSettings.WeatherProviderEnum.OpenWeatherMaps Then Return Nothing
        ' With no key there is no network call; the headline repeats the paragraph text.
        If String.IsNullOrWhiteSpace(settings.Weather.OpenWeatherMapSettings?.APIKey) Then
            Dim wr As New WeatherReport.WeatherParagraph
            wr.Value = "You have not entered an OpenWeather API key in Station Settings"
            wr.Title = $"Could not read the latest weather from {Me.ProviderLongCaption}"
            Dim returnValue As WeatherReport = Nothing
            ' Invoke blocks until the dispatcher has built the report, so returnValue is set
            ' before the following lines use it; the properties are then assigned on the calling
            ' thread.
            Application.Current.Dispatcher.Invoke(Sub() returnValue = New WeatherReport())
            returnValue.WeatherHeadline = wr.Value
            Dim paragraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {wr}
            returnValue.WeatherParagraphs = paragraphs
            Return returnValue
        End If
        ' Declared outside the Try so the error handler can still show the address that was
        ' requested.
        Dim requestUri As String = ""
        'Is this one day or five
        Select Case settings.Weather.OpenWeatherMapSettings.Period
            Case StationSettings.OpenWeatherMapPeriodEnum.OneDay
                requestUri = REQUEST_URI_ONE_DAY
            Case StationSettings.OpenWeatherMapPeriodEnum.FiveDay
                requestUri = REQUEST_URI_FIVE_DAY
            Case Else
                ' Any other period value stops here, before a request is made.
                Return Nothing
        End Select
        'REST APIs are case sensitive.. lat and lon must be lower case
        requestUri = String.Concat(requestUri, $"lat={settings.InternetServices.LocationLatitude.ToInvariantString}&lon={settings.InternetServices.LocationLongitude.ToInvariantString}")
        ' The key travels in plain text in the query; the error handler masks it before reporting.
        ' A one-day metric request ends up like
        ' "...weather?lat=..&lon=..&appid=KEY&mode=xml&units=metric".
        requestUri = String.Concat(requestUri, $"&appid={settings.Weather.OpenWeatherMapSettings.APIKey}")
        requestUri = String.Concat(requestUri, $"&mode=xml")
        ' Any units value other than Metric is sent as imperial.
        requestUri = String.Concat(requestUri, $"&units=", If(settings.Weather.OpenWeatherMapSettings.Units = StationSettings.OpenWeatherMapUnitsEnum.Metric, "metric", "imperial"))
        Try
            Dim _content As New String("")
            ' A new client is created and disposed for each read; EnsureSuccessStatusCode throws
            ' on non-2xx statuses, and that exception is handled by the Catch below.
            Using httpClient As New System.Net.Http.HttpClient()
                'Execute get...
                Using response As HttpResponseMessage = Await httpClient.GetAsync(requestUri)
                    'Throws if not 2xxs
                    response.EnsureSuccessStatusCode()
                    'Read data into content
                    _content = Await response.Content.ReadAsStringAsync()
                End Using
            End Using
            ' An empty body returns Nothing rather than an error report.
            If String.IsNullOrWhiteSpace(_content) Then Return Nothing
            ' Parsing runs on the thread pool; malformed XML is swallowed and yields Nothing,
            ' which the next line turns into a Nothing result.
            Dim info As XElement = Await Task.Run(Function()
                                                      Try
                                                          Using str As IO.StringReader = New IO.StringReader(_content)
                                                              Return XElement.Load(str)
                                                          End Using
                                                      Catch ex As Exception
                                                      End Try
                                                      Return Nothing
                                                  End Function)
            If info Is Nothing Then Return Nothing
            Dim returnValue As WeatherReport = Nothing
            Application.Current.Dispatcher.Invoke(Sub() returnValue = New WeatherReport())
            ' This runs before the one-day lastupdate value is read, so the report carries the
            ' local time of this fetch unless a lastupdate value replaces it.
            returnValue.WeatherLastUpdated = DateAndTime.Now
            Dim paragraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
            ' The content list collects sentence fragments; the five-day branch clears it for each
            ' forecast slot.
            Dim strPara As String, content As New List(Of String)
            'Read for the 1D option... This is one dimentional weather
            If settings.Weather.OpenWeatherMapSettings.Period = StationSettings.OpenWeatherMapPeriodEnum.OneDay Then
                Try
                    ' If lastupdate is missing, the value passed on is Nothing and XmlConvert
                    ' throws; the empty Catch then keeps the fetch time. A present value is read
                    ' as UTC and shown in local time.
                    Dim elLastupdated = info.Descendants("lastupdate").FirstOrDefault
                    Dim dLastUpdated As Date = XmlConvert.ToDateTime(elLastupdated?.@value, XmlDateTimeSerializationMode.Utc)
                    returnValue.WeatherLastUpdated = dLastUpdated.ToLocalTime
                Catch ex As Exception
                End Try
                strPara = ""
                'Weather paragraph
                Dim elFeelsLike As XElement = info.Descendants("feels_like").FirstOrDefault
                ' Val takes the leading numeric part of the attribute (0 if none), and Math.Round
                ' uses banker's rounding: "12.5" gives 12 and "13.5" gives 14. For example, value
                ' "12.46" with unit "celsius" gives "Temperature 12° celsius".
                Dim elTemp As XElement = info.Descendants("temperature").FirstOrDefault
                If elTemp IsNot Nothing Then
                    strPara = $"Temperature {Math.Round(Val(elTemp.@value))}° {elTemp.@unit}"
                    If elFeelsLike IsNot Nothing Then strPara = $"{strPara}, but feeling like {Math.Round(Val(elFeelsLike.@value))}° {elFeelsLike.@unit}"
                    content.Add(strPara)
                End If
                Dim elHumidity As XElement = info.Descendants("humidity").FirstOrDefault
                If elHumidity IsNot Nothing Then
                    ' Value and unit are joined with no space, so value "81" and unit "%" read
                    ' "Humidity of 81%".
                    strPara = $"Humidity of {elHumidity.@value}{elHumidity.@unit}"
                    content.Add(strPara)
                End If
                'Add wind info
                Dim elWind As XElement = info.Descendants("wind").FirstOrDefault
                If elWind IsNot Nothing Then
                    Dim elWindDirection As XElement = elWind.Descendants("direction").FirstOrDefault
                    Dim elWindSpeed As XElement = elWind.Descendants("speed").FirstOrDefault
                    ' Built in the order speed name, direction, speed value, gusts. For example,
                    ' "Gentle Breeze", "South-southwest", 4.1 and "m/s" give "Wind: Gentle Breeze
                    ' from the South-southwest, with speeds of 4.1 m/s". Only the presence of a
                    ' gusts element is checked.
                    strPara = $"Wind: {elWindSpeed.@name}"
                    If elWindDirection IsNot Nothing Then strPara = strPara & $" from the {elWindDirection.@name}"
                    strPara = strPara & $", with speeds of {elWindSpeed.@value} {elWindSpeed.@unit}"
                    If elWind.Descendants("gusts").FirstOrDefault IsNot Nothing Then strPara = strPara & ", and some gusts"
                    content.Add(strPara)
                End If
                'Add clouds info
                Dim elClouds As XElement = info.Descendants("clouds").FirstOrDefault
                If elClouds IsNot Nothing Then
                    ' Title-cases the cloud description, so "overcast clouds" becomes "Overcast
                    ' Clouds".
                    strPara = $"{StrConv(elClouds.@name, VbStrConv.ProperCase)}"
                    content.Add(strPara)
                End If
                'Location Paragraph
                Dim elCities = info.Descendants("city")
                ' The axis properties on a sequence take the first match: @name comes from the
                ' first city element and Value from the first country element.
                Dim elCountry = elCities.Descendants("country")
                ' The paragraph separates fragments with a period and line feed, while the
                ' headline below uses a period and two spaces. Neither adds a period after the
                ' last fragment.
                Dim content2 = Join(content.ToArray, "." & vbLf)
                paragraphs.Add(New WeatherReport.WeatherParagraph With {
                               .Title = $"Current Weather For {elCities.@name}, {elCountry.Value}",
                               .Value = content2})
                content2 = Join(content.ToArray, ".  ")
                returnValue.WeatherHeadline = content2

            ElseIf settings.Weather.OpenWeatherMapSettings.Period = StationSettings.OpenWeatherMapPeriodEnum.FiveDay Then
                ' The first paragraph carries only the location title and an empty value; the
                ' forecast slots follow it.
                Dim lctName = info.Descendants("location").Descendants("name").Value
                Dim lctCountry = info.Descendants("location").Descendants("country").Value
                paragraphs.Add(New WeatherReport.WeatherParagraph With {.Title = $"Weather for the next 5 days around {lctName}, {lctCountry}", .Value = ""})
                ' Each child of the forecast element is one time slot, whose from attribute marks
                ' its start.
                Dim forecasts = info.Descendants("forecast")
                Dim i As Integer = 0
                For Each el As XElement In forecasts.Elements
                    Dim elSymbol As XElement = Nothing
                    Dim elTemp As XElement = Nothing
                    Dim elFeelsLike As XElement = Nothing
                    Dim elHumidity As XElement = Nothing
                    Dim elWinDirection As XElement = Nothing
                    Dim elWindSpeed As XElement = Nothing
                    Dim elClouds As XElement = Nothing
                    Dim elPrecipitation As XElement = Nothing
                    content.Clear()
                    Dim content2 As String = ""
                    Dim content3 As String = ""
                    Dim strContent As String = ""
                    'Get data
                    Dim valFrom As Date = XmlConvert.ToDateTime(el.@from, XmlDateTimeSerializationMode.Utc).ToLocalTime
                    elSymbol = el.Descendants("symbol").FirstOrDefault
                    If elSymbol IsNot Nothing Then
                        strContent = $"Generally: {StrConv(elSymbol.@name, VbStrConv.ProperCase)}"
                        content.Add(strContent)
                    End If
                    elTemp = el.Descendants("temperature").FirstOrDefault
                    If elTemp IsNot Nothing Then
                        strContent = $"Temperature {Math.Round(Val(elTemp.@value))}° {StrConv(elTemp.@unit, VbStrConv.ProperCase)}"
                        elFeelsLike = el.Descendants("feels_like").FirstOrDefault
                        If elFeelsLike IsNot Nothing Then strContent = $"{strContent}, but feeling like {Math.Round(Val(elFeelsLike.@value))}° {StrConv(elFeelsLike.@unit, VbStrConv.ProperCase)}"
                        content.Add(strContent)
                    End If
                    elHumidity = el.Descendants("humidity").FirstOrDefault
                    If elHumidity IsNot Nothing Then
                        strContent = $"Humidity of {elHumidity.@value}{elHumidity.@unit}"
                        content.Add(strContent)
                    End If
                    'winds
                    Dim strWind As String = ""
                    ' This branch reads windSpeed and windDirection, and takes the speed from the
                    ' mps attribute. This differs from the one-day branch's wind, speed and value.
                    elWindSpeed = el.Descendants("windSpeed").FirstOrDefault
                    elWinDirection = el.Descendants("windDirection").FirstOrDefault
                    ' With a direction the sentence starts "<speed name> winds from the
                    ' <direction>", or "Winds from the <direction>" when speed is absent. The
                    ' speed clause is then always appended.
                    If elWinDirection IsNot Nothing Then
                        If elWindSpeed IsNot Nothing Then
                            strWind = $"{elWindSpeed.@name} winds from the {elWinDirection.@name}"
                        Else
                            strWind = $"Winds from the {elWinDirection.@name}"
                        End If
                    End If
                    If String.IsNullOrWhiteSpace(strWind) = False Then
                        strWind = strWind & $", with speeds of {elWindSpeed.@mps} {elWindSpeed.@unit}"
                    Else
                        ' Reached when there is no direction, giving for example "Winds with
                        ' speeds of 3.2 m/s".
                        strWind = $"Winds with speeds of {elWindSpeed.@mps} {elWindSpeed.@unit}"
                    End If
                    If el.Descendants("gusts").FirstOrDefault IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(strWind) = False Then
                            strWind = strWind & ", and some gusts"
                        Else
                            strWind = strWind & "Some gusts of wind"
                        End If
                    End If
                    If String.IsNullOrWhiteSpace(strWind) = False Then content.Add(strWind)

                    elClouds = el.Descendants("clouds").FirstOrDefault
                    If elClouds IsNot Nothing Then
                        ' Here the cloud text comes from the value attribute, not the name
                        ' attribute used for current weather.
                        strContent = $"{StrConv(elClouds.@value, VbStrConv.ProperCase)}"
                        content.Add(strContent)
                    End If
                    elPrecipitation = el.Descendants("precipitation").FirstOrDefault
                    ' Only the presence of a precipitation element counts; its amount is not
                    ' shown.
                    If elPrecipitation IsNot Nothing Then
                        strContent = "Some precipitation"
                        content.Add(strContent)
                    End If
                    'Add to paragraphs
                    content2 = $"{valFrom.DayOfWeek.ToString} {valFrom.ToShortTimeString}"
                    content3 = Join(content.ToArray, "." & vbLf)
                    paragraphs.Add(New WeatherReport.WeatherParagraph With {
                                  .Title = content2,
                                   .Value = content3})
                    ' Only the first slot supplies the headline, so it describes the nearest
                    ' forecast period.
                    If i = 0 Then returnValue.WeatherHeadline = Join(content.ToArray, ".  ")
                    i += 1
                Next

            End If

            ' The location paragraph stays first, followed by the slot paragraphs in document
            ' order.
            returnValue.WeatherParagraphs = paragraphs
            Return returnValue
        Catch ex As Exception
            ' The key is non-blank here because the blank case returned before the Try, so Replace
            ' masks it as "***" in the address passed to ReportError. The text that ReportError
            ' returns becomes both the headline and the only paragraph.
            Dim rpt As String = ReportError($"reading the OpenWeatherMap weather from '{requestUri.Replace(settings.Weather.OpenWeatherMapSettings.APIKey, "***")}'", ex, silentMode)
            Dim wr As New WeatherReport.WeatherParagraph
            wr.Value = rpt
            wr.Title = $"Could not read the latest weather from {Me.ProviderLongCaption}"
            Dim returnValue As WeatherReport = Nothing
            Application.Current.Dispatcher.Invoke(Sub() returnValue = New WeatherReport())
            returnValue.WeatherHeadline = rpt
            Dim paragraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {wr}
            returnValue.WeatherParagraphs = paragraphs
            Return returnValue
        End Try

    End Function
End Class
