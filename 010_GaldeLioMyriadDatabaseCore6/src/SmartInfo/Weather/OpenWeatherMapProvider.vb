' Fetches weather for the station's location from the OpenWeatherMap web service and turns the XML
' reply into a WeatherReport. ReadFromSourceAsync checks the settings, builds a query URI,
' downloads it through HttpController and parses the XML on a worker thread. It then creates the
' report on the WPF dispatcher and fills it in one of two ways: a single current-conditions
' paragraph, or a header paragraph followed by one paragraph per forecast time slot. Each
' paragraph is built from a list of sentence fragments that are joined at the end. A missing API
' key, or any exception after the request is built, yields a one-paragraph failure report instead
' of Nothing.
Imports System.Threading.Tasks
Imports GaldeLio.MyriadCore6
Imports System.Net.Http
Imports System.Xml.Linq
Imports System.Xml
Imports GaldeLio.MyriadDatabaseCore6.StationSettings
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.ModDebug
Imports GaldeLio.Localisation


Namespace SmartInfo.Weather
    ''' <summary>
    ''' Supplies weather reports through IWeatherProvider; all network and parsing work happens in
    ''' ReadFromSourceAsync.
    ''' </summary>
    Public Class OpenWeatherMapProvider
        Implements IWeatherProvider, INotifyPropertyChanged

#Region "Task Bindings"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged for the named property so that bound views can refresh.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region


        ''' <summary>
        ''' This identifier and the caption below return the same fixed text; the caption also
        ''' appears in failure paragraph titles.
        ''' </summary>
        Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
            Get
                Return "OpenWeatherMap.org"
            End Get
        End Property
        Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
            Get
                Return "OpenWeatherMap.org"
            End Get
        End Property


        ''' <summary>
        ''' Tells IWeatherProvider callers to poll once an hour.
        ''' </summary>
        Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
            Get
                Return TimeSpan.FromMinutes(60)
            End Get
        End Property

        ''' <summary>
        ''' Endpoint for current conditions. It is used only when Period is CurrentDay, and
        ''' ReadFromSourceAsync appends the query string to it.
        ''' </summary>
        Private Const REQUEST_URI_ONE_DAY As String = "http://api.openweathermap.org/data/2.5/weather?"
        ''' <summary>
        ''' Endpoint for the multi-slot forecast, used only when Period is Next5Days. The reply
        ''' holds a forecast element whose children are time slots.
        ''' </summary>
        Private Const REQUEST_URI_FIVE_DAY As String = "http://api.openweathermap.org/data/2.5/forecast?"
        ''' <summary>
        ''' Returns Nothing when no weather settings exist, when another provider is selected, when
        ''' the period is unknown, when the body is empty, or when the XML cannot be parsed. It
        ''' returns a failure report for a missing key or for any exception. Otherwise it returns a
        ''' filled report. silentMode is passed only to ReportError.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
            If settings?.Weather Is Nothing Then Return Nothing
            ' A station set to a different provider gets Nothing, so the caller can try its own
            ' provider.
            Dim weatherSettings = settings.Weather : If weatherSettings.Provider <> StationSettings.WeatherProviderEnum.OpenWeatherMap Then Return Nothing
            ' A blank or whitespace key short-circuits before any request, because the service
            ' needs appid in the query.
            If String.IsNullOrWhiteSpace(weatherSettings?.OpenWeatherMapSettings?.APIKey) Then
                Dim failureReport As WeatherReport = Nothing
                Dim FailureParagraph As New WeatherReport.WeatherParagraph With {.Value = My.Resources.WeatherResources.YouHaveNotEnteredAnOpenWeatherApiKeyInStationSettingsText,
                        .Title = String.Format(My.Resources.WeatherResources.CouldNotReadLatestWeatherFrom0Text, Me.ProviderLongCaption)}
                ' Invoke blocks until the dispatcher has built the report, so failureReport is set
                ' before the next line uses it. This needs Application.Current to exist.
                Windows.Application.Current.Dispatcher.Invoke(Sub() failureReport = New WeatherReport)
                ' The headline and the single paragraph carry the same message, so either display
                ' shows why no weather is available.
                failureReport.WeatherHeadline = FailureParagraph.Value
                Dim FailureParagraphs As New System.Collections.ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)({FailureParagraph})
                failureReport.WeatherParagraphs = FailureParagraphs
                Return failureReport
            End If
            Dim requestUri As String = ""
            ' Only the two known periods build a URI. Any other value returns Nothing before a
            ' request is made.
            Select Case settings.Weather.OpenWeatherMapSettings.Period
                Case OpenWeatherMapPeriodEnum.CurrentDay
                    requestUri = REQUEST_URI_ONE_DAY
                Case OpenWeatherMapPeriodEnum.Next5Days
                    requestUri = REQUEST_URI_FIVE_DAY
                Case Else
                    Return Nothing
            End Select
            ' Latitude and longitude go through ToInvariantString before they enter the query,
            ' giving e.g. "lat=51.5&lon=-0.12".
            requestUri = requestUri & String.Format("lat={0}&lon={1}", ToInvariantString(settings.InternetServices.LocationLatitude), ToInvariantString(settings.InternetServices.LocationLongitude))
            ' The key is appended as plain text. The catch block masks it before the URI is put
            ' into an error message.
            requestUri = requestUri & "&appid=" & weatherSettings.OpenWeatherMapSettings.APIKey
            ' mode=xml asks for XML instead of JSON, which the XElement parsing below depends on.
            requestUri = requestUri & "&mode=xml"
            ' Only Imperial asks the service for imperial units. Metric and British both receive
            ' metric data, so British wind figures arrive in m/s and are converted to miles per
            ' hour below.
            requestUri = requestUri & "&units=" & If(weatherSettings.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.Imperial, "imperial", "metric")
            Try
                Dim response As String = ""
                Dim report As WeatherReport = Nothing
                ' EnsureSuccessStatusCode throws on a non-success status, and the outer catch
                ' turns that into a failure report.
                Using downloadResponse = Await HttpController.Instance.GetAsync(requestUri)
                    downloadResponse.EnsureSuccessStatusCode()
                    response = Await downloadResponse.Content.ReadAsStringAsync()
                    ' An empty body returns Nothing. The Using block still disposes the response
                    ' on that return.
                    If String.IsNullOrWhiteSpace(response) Then Return Nothing
                End Using
                ' Parsing runs on a thread-pool thread. Any parse error is swallowed and gives
                ' Nothing, so malformed XML returns Nothing rather than a failure report.
                Dim doc = Await Task.Run(Function()
                                              Try
                                                  Using stringReader As New System.IO.StringReader(response)
                                                      Return XElement.Load(stringReader)
                                                  End Using
                                              Catch ex As Exception
                                                  Return Nothing
                                              End Try
                                          End Function)
                If doc Is Nothing Then Return Nothing
                ' Same dispatcher construction as above. report must be set here before any
                ' field is written.
                Windows.Application.Current.Dispatcher.Invoke(Sub() report = New WeatherReport)
                ' The time of this fetch, unless a lastupdate value below replaces it.
                report.WeatherLastUpdated = Now
                ' These locals are shared by both branches. In the forecast branch the component
                ' list and the element variables are reset for each time slot.
                Dim WeatherParagraphCollection As New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
                Dim WeatherComponents As New List(Of String)
                Dim WeatherLastUpdated As DateTime
                Dim item_Symbol_data, item_Wind_Node, item_WindDirection_Data, item_WindSpeed_Data, item_Humidity_Data, item_WeatherNode, item_Temperature_data As XElement
                ' The current-conditions reply is read as one block and produces exactly one
                ' paragraph.
                If settings.Weather.OpenWeatherMapSettings.Period = OpenWeatherMapPeriodEnum.CurrentDay Then
                    Try
                        ' Takes the first lastupdate element anywhere in the document. Its value
                        ' attribute is parsed as UTC.
                        Dim WeatherLastUpdatedElement = doc.Descendants(XName.Get("lastupdate")).FirstOrDefault()
                        ' A missing lastupdate passes Nothing to ToDateTime, which throws. The
                        ' empty catch leaves the time of this fetch in place.
                        WeatherLastUpdated = XmlConvert.ToDateTime(If(WeatherLastUpdatedElement Is Nothing, Nothing, WeatherLastUpdatedElement.@value), System.Xml.XmlDateTimeSerializationMode.Utc)
                        ' Converting to local time here means report times match the station
                        ' clock; without it a UTC time would be shown as local.
                        report.WeatherLastUpdated = WeatherLastUpdated.ToLocalTime
                    Catch ex As Exception
                    End Try
                    ' This single paragraph collects temperature, humidity and wind figures; its
                    ' text comes from WeatherComponents at the end.
                    Dim WeatherParagraph As New WeatherReport.WeatherParagraph
                    'Gather the various sections of weather data to this collection, so they can easily be joined to form a WeatherParagraph
                    Dim thisWeatherComponent As String
                    'Collect the individual components of the weather and store them all here
                    item_WeatherNode = doc.Descendants(XName.Get("weather")).FirstOrDefault()
                    If item_WeatherNode IsNot Nothing Then
                        Dim Document As String = item_WeatherNode.@value
                        ' In VB a Nothing string compares as empty, so a missing value attribute
                        ' adds no Summary line. ProperCase turns "light rain" into "Light Rain".
                        If Document > "" Then
                            WeatherComponents.Add("Summary: " & StrConv(Document, VbStrConv.ProperCase))
                        End If
                    End If
                    Dim item_FeelsLike_Data = doc.Descendants(XName.Get("feels_like")).FirstOrDefault()
                    item_Temperature_data = doc.Descendants(XName.Get("temperature")).FirstOrDefault()
                    If item_Temperature_data IsNot Nothing Then
                        ' Val reads the leading number with a dot decimal and gives 0 for
                        ' non-numeric text, so a bad value becomes 0 rather than throwing.
                        WeatherParagraph.Temperature = Val(item_Temperature_data.@value)
                        ' Imperial picks 1 of TemperatureUnitEnum and every other setting picks 0.
                        ' The report copies the paragraph's units and temperature as its top-level
                        ' figures.
                        WeatherParagraph.TemperatureUnits = CType(If(settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.Imperial, 1, 0), TemperatureUnitEnum)
                        report.WeatherTemperatureUnits = WeatherParagraph.TemperatureUnits
                        report.WeatherTemperature = WeatherParagraph.Temperature

                        ' The unit attribute is appended exactly as received, without the
                        ' ProperCase used in the forecast branch.
                        thisWeatherComponent = String.Format("Temperature {0}° {1}", WeatherParagraph.Temperature, item_Temperature_data.@unit)
                        If item_Temperature_data.@min IsNot Nothing Then WeatherParagraph.MinTemperature = Val(item_Temperature_data.@min)
                        If item_Temperature_data.@max IsNot Nothing Then WeatherParagraph.MaxTemperature = Val(item_Temperature_data.@max)

                        If item_FeelsLike_Data IsNot Nothing Then
                            ' Assigning Val's Double to an Integer rounds it, so a feels-like of
                            ' 12.6 is stored and spoken as 13.
                            Dim FeelsLike As Integer = Val(item_FeelsLike_Data.@value)
                            report.WeatherTemperatureFeelsLike = FeelsLike
                            ' The feels-like phrase is added only when IsNumberNear, given a
                            ' tolerance of 3, returns False for the two temperatures.
                            If Not (IsNumberNear(FeelsLike, WeatherParagraph.Temperature.Value, 3)) Then
                                thisWeatherComponent = thisWeatherComponent & String.Format(", but feeling like {0}°", FeelsLike)
                            End If
                        End If

                        WeatherComponents.Add(thisWeatherComponent)
                    End If

                    item_Humidity_Data = doc.Descendants(XName.Get("humidity")).FirstOrDefault()
                    If item_Humidity_Data IsNot Nothing Then
                        WeatherParagraph.Humidity = Val(item_Humidity_Data.@value)
                        ' The value and unit are joined with no space, e.g. value 81 and unit "%"
                        ' give "Humidity of 81%".
                        thisWeatherComponent = String.Format("Humidity of {0}{1}", WeatherParagraph.Humidity, item_Humidity_Data.@unit)
                        WeatherComponents.Add(thisWeatherComponent)
                    End If
                    item_Wind_Node = doc.Descendants(XName.Get("wind")).FirstOrDefault()
                    If item_Wind_Node IsNot Nothing Then
                        '                       <wind>
                        '           <speed value="4.11" 
                        ' name="Moderate breeze" />
                        '           <direction value="198.002" 
                        ' code="SSW" name="South-southwest" />
                        '           <gusts />
                        '       </wind>
                        item_WindDirection_Data = item_Wind_Node.Descendants(XName.Get("direction")).FirstOrDefault()
                        ' The wind text starts from the speed element's descriptive name
                        ' attribute, and the direction name is appended when present.
                        item_WindSpeed_Data = item_Wind_Node.Descendants(XName.Get("speed")).FirstOrDefault()
                        thisWeatherComponent = String.Format("Wind: {0}", item_WindSpeed_Data.@name)
                        If item_WindDirection_Data IsNot Nothing Then
                            WeatherParagraph.WindDirection = item_WindDirection_Data.@name
                            thisWeatherComponent = thisWeatherComponent & String.Format(" from the {0}", WeatherParagraph.WindDirection)
                        End If
                        Dim windSpeed As Integer = 0
                        Try
                            Dim windSpeedText = item_WindSpeed_Data.@value
                            Dim windSpeedDouble As Double
                            ' The parse uses the invariant culture, so "4.11" reads as 4.11
                            ' whatever the machine locale. Assigning it to the Integer rounds it
                            ' to 4.
                            If Not String.IsNullOrEmpty(windSpeedText) AndAlso Double.TryParse(windSpeedText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, windSpeedDouble) Then windSpeed = windSpeedDouble
                            Select Case item_WindSpeed_Data.@unit.ToLower
                                Case "m/s"
                                    If settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.British Then
                                        ' MetersPerSecond to Miles Per Hour
                                        WeatherParagraph.WindSpeedUnits = WindSpeedUnitEnum.milesperhour
                                        ' Worked example: 4.11 m/s rounds to 4, then 4 * 3600 /
                                        ' 1000 = 14.4 km/h, then * 5 / 8 = 9 miles per hour.
                                        WeatherParagraph.WindSpeed = windSpeed * 3600 / 1000 * 5.0 / 8.0
                                        thisWeatherComponent = thisWeatherComponent & String.Format(", with speeds of {0} miles per hour", WeatherParagraph.WindSpeed)
                                    Else
                                        ' Metric, and any non-British setting whose reply is in
                                        ' m/s, is shown as km/h. For example 4 m/s gives 14.4.
                                        WeatherParagraph.WindSpeedUnits = WindSpeedUnitEnum.kilometersperhour
                                        WeatherParagraph.WindSpeed = windSpeed * 3600 / 1000
                                        thisWeatherComponent = thisWeatherComponent & String.Format(", with speeds of {0} kilometers per hour", WeatherParagraph.WindSpeed)
                                    End If
                                Case Else
                                    ' Units other than m/s, such as imperial replies, are stored
                                    ' and spoken with the unit text as received, with no
                                    ' conversion.
                                    WeatherParagraph.WindSpeed = windSpeed
                                    thisWeatherComponent = thisWeatherComponent & String.Format(", with speeds of {0} {1}", windSpeed, item_WindSpeed_Data.@unit)
                            End Select
                        Catch ex As Exception
                        End Try
                        Try

                            ' An empty gusts element has no attributes and is skipped. A gust
                            ' value that cannot be converted throws, and the empty catch drops
                            ' only the gust phrase.
                            Dim item_WindGusts_Data = item_Wind_Node.Descendants(XName.Get("gusts")).FirstOrDefault()
                            If item_WindGusts_Data IsNot Nothing AndAlso item_WindGusts_Data.HasAttributes Then
                                ' True for both Metric and British, since only Imperial requests
                                ' non-metric data.
                                Dim isMetersPerScond As Boolean = settings.Weather.OpenWeatherMapSettings.Units <> StationSettings.WeatherUnitsEnum.Imperial
                                ' Worked example: gust 7.4 rounds to 7, windGustsKmph is
                                ' Round(25.2) = 25, and British sets gusts to CInt(15.625) = 16.
                                Dim gusts As Double = Math.Round(Convert.ToDouble(item_WindGusts_Data.@value))
                                Dim gustsAsReceived As Double = gusts
                                Dim windGustsKmph As Double = Math.Round(If(isMetersPerScond, gusts * 3600.0 / 1000, 0))
                                If settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.British Then
                                    gusts = CInt(windGustsKmph * 5 / 8)
                                    isMetersPerScond = False
                                End If
                                ' A gust is spoken only when it is at least 2 above the rounded
                                ' steady speed, both in the units of the response.
                                If gustsAsReceived >= windSpeed + 2 Then

                                    ' With a steady speed of 4 m/s, 7 >= 6 passes. Metric then
                                    ' speaks 25 (km/h), British speaks 16, and Imperial speaks the
                                    ' rounded value as received.
                                    If isMetersPerScond Then
                                        thisWeatherComponent = thisWeatherComponent & String.Format(", gusting to {0}", windGustsKmph)
                                    Else
                                        thisWeatherComponent = thisWeatherComponent & String.Format(", gusting to {0}", gusts)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try


                        ' The wind fragment is added after both Try blocks, so a failed speed or
                        ' gust step still keeps the name and direction text.
                        WeatherComponents.Add(thisWeatherComponent)
                    End If
                    ' Current conditions use the clouds element's name attribute as their last
                    ' fragment.
                    item_Symbol_data = doc.Descendants(XName.Get("clouds")).FirstOrDefault()
                    If item_Symbol_data IsNot Nothing Then
                        thisWeatherComponent = String.Format("{0}", StrConv(item_Symbol_data.@name, VbStrConv.ProperCase))
                        WeatherComponents.Add(thisWeatherComponent)
                    End If
                    ' The name attribute of the first city element and the text of the first
                    ' country element beneath it form the title. A missing one leaves a blank in
                    ' the text.
                    Dim AreaTextCityNodes = doc.Descendants(XName.Get("city"))
                    Dim AreaTextCountryNodes = AreaTextCityNodes.Descendants(XName.Get("country"))
                    WeatherParagraph.Title = String.Format("Current Weather For {0}, {1}", AreaTextCityNodes.@name, AreaTextCountryNodes.Value)

                    ' Paragraph lines end with a full stop and a line feed. The headline joins the
                    ' same fragments with ".  " for single-line display.
                    WeatherParagraph.Value = Join(WeatherComponents.ToArray, "." & vbLf)
                    WeatherParagraphCollection.Add(WeatherParagraph)
                    report.WeatherHeadline = Join(WeatherComponents.ToArray, ".  ")
                ElseIf settings.Weather.OpenWeatherMapSettings.Period = OpenWeatherMapPeriodEnum.Next5Days Then
                    Dim AreaTextCityNodes = doc.Descendants(XName.Get("location"))
                    Dim AreaTextCityName = AreaTextCityNodes.Descendants(XName.Get("name"))
                    Dim AreaTextCountryNodes = doc.Descendants(XName.Get("location")).Descendants(XName.Get("country"))
                    ' This first paragraph is only a header, with empty Value. The time-slot
                    ' paragraphs follow it in document order.
                    WeatherParagraphCollection.Add(New WeatherReport.WeatherParagraph With {.Title = String.Format("Weather for the next 5 days around {0}, {1}", AreaTextCityName.Value, AreaTextCountryNodes.Value), .Value = ""})
                    Dim Document As String
                    Dim forecast As IEnumerable(Of XElement) = doc.Descendants(XName.Get("forecast"))
                    ' The report-level temperature, units and feels-like are taken from the first
                    ' slot that has a temperature element. The flag is cleared after that slot.
                    Dim AssignValuesOncePending As Boolean = True
                    Dim ForecastIndex As Integer
                    ' Each child element of the forecast element is one time slot and becomes one
                    ' paragraph.
                    For Each ForecastTimePeriodNode As XElement In forecast.Elements
                        item_Symbol_data = Nothing
                        item_Humidity_Data = Nothing
                        item_Wind_Node = Nothing
                        item_WindDirection_Data = Nothing
                        item_WindSpeed_Data = Nothing
                        item_WeatherNode = Nothing
                        item_Temperature_data = Nothing
                        ' The list is shared across iterations, so clearing it stops one slot's
                        ' fragments from leaking into the next.
                        WeatherComponents.Clear()
                        Dim WeatherParagraph As New WeatherReport.WeatherParagraph
                        ' A slot without a from attribute makes ToDateTime throw. That is outside
                        ' any inner Try, so the whole fetch becomes the error report. The time is
                        ' parsed in UTC mode and converted to local time.
                        Dim TimeStamp As DateTime = XmlConvert.ToDateTime(ForecastTimePeriodNode.@from, System.Xml.XmlDateTimeSerializationMode.Utc).ToLocalTime
                        ' Forecast slots take their summary from the symbol element's name, unlike
                        ' the weather element used for current conditions.
                        item_Symbol_data = ForecastTimePeriodNode.Descendants(XName.Get("symbol")).FirstOrDefault()
                        If item_Symbol_data IsNot Nothing Then
                            Document = "Summary: " & StrConv(item_Symbol_data.@name, VbStrConv.ProperCase)
                            WeatherComponents.Add(Document)
                        End If

                        item_Temperature_data = ForecastTimePeriodNode.Descendants(XName.Get("temperature")).FirstOrDefault()
                        If item_Temperature_data IsNot Nothing Then
                            WeatherParagraph.Temperature = Val(item_Temperature_data.@value)

                            ' Here the unit text is proper-cased before it is shown.
                            Document = String.Format("Temperature {0}° {1}", WeatherParagraph.Temperature, StrConv(item_Temperature_data.@unit, VbStrConv.ProperCase))
                            If item_Temperature_data.@min IsNot Nothing Then WeatherParagraph.MinTemperature = Val(item_Temperature_data.@min)
                            If item_Temperature_data.@max IsNot Nothing Then WeatherParagraph.MaxTemperature = Val(item_Temperature_data.@max)

                            Dim item_FeelsLike_Data = ForecastTimePeriodNode.Descendants(XName.Get("feels_like")).FirstOrDefault()
                            If item_FeelsLike_Data IsNot Nothing Then
                                Dim FeelsLike As Integer = Val(item_FeelsLike_Data.@value)
                                ' Feels-like is copied to the report only while the flag is still
                                ' set, that is, for the first slot with a temperature.
                                If AssignValuesOncePending Then
                                    report.WeatherTemperatureFeelsLike = FeelsLike
                                End If
                                If Not (IsNumberNear(FeelsLike, WeatherParagraph.Temperature.Value, 3)) Then
                                    If item_FeelsLike_Data IsNot Nothing Then Document = Document & String.Format(", but feeling like {0}°", FeelsLike)
                                End If
                            End If
                            WeatherComponents.Add(Document)
                            ' Same unit choice as for current conditions: Imperial gives 1 and
                            ' every other setting gives 0.
                            WeatherParagraph.TemperatureUnits = CType(If(settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.Imperial, 1, 0), TemperatureUnitEnum)
                            If AssignValuesOncePending Then
                                report.WeatherTemperatureUnits = WeatherParagraph.TemperatureUnits.Value
                                report.WeatherTemperature = WeatherParagraph.Temperature.Value
                                AssignValuesOncePending = False
                            End If
                        End If


                        item_Humidity_Data = ForecastTimePeriodNode.Descendants(XName.Get("humidity")).FirstOrDefault()
                        If item_Humidity_Data IsNot Nothing Then
                            WeatherParagraph.Humidity = Val(item_Humidity_Data.@value)
                            Document = String.Format("Humidity of {0}{1}", WeatherParagraph.Humidity, item_Humidity_Data.@unit)
                            WeatherComponents.Add(Document)
                        End If

                        Dim strForecast As String = ""
                        ' Forecast slots hold windSpeed and windDirection as separate elements.
                        ' The sentence is begun only when a direction exists.
                        item_WindSpeed_Data = ForecastTimePeriodNode.Descendants(XName.Get("windSpeed")).FirstOrDefault()
                        item_WindDirection_Data = ForecastTimePeriodNode.Descendants(XName.Get("windDirection")).FirstOrDefault()
                        If item_WindDirection_Data IsNot Nothing Then
                            WeatherParagraph.WindDirection = item_WindDirection_Data.@name
                            If item_WindSpeed_Data IsNot Nothing Then
                                strForecast = String.Format("{0} winds from the {1}", item_WindSpeed_Data.@name, WeatherParagraph.WindDirection)
                            Else
                                strForecast = String.Format("Winds from the {0}", WeatherParagraph.WindDirection)
                            End If
                        End If
                        Dim windSpeed As Integer = 0
                        Try
                            ' The mps attribute is rounded into the Integer. A slot with no
                            ' windSpeed element throws here, and the empty catch leaves windSpeed
                            ' at 0 and adds no speed text.
                            windSpeed = Convert.ToDouble(item_WindSpeed_Data.@mps)
                            Select Case item_WindSpeed_Data.@unit.ToLower
                                Case "m/s"
                                    If settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.British Then
                                        ' MetersPerSecond to Miles Per Hour
                                        WeatherParagraph.WindSpeedUnits = WindSpeedUnitEnum.milesperhour
                                        ' Same conversion as for current conditions: 4 m/s gives
                                        ' 14.4 km/h and then 9 miles per hour.
                                        WeatherParagraph.WindSpeed = windSpeed * 3600 / 1000 * 5.0 / 8.0
                                        strForecast = strForecast & String.Format(", with speeds of {0} miles per hour", WeatherParagraph.WindSpeed)
                                    Else
                                        WeatherParagraph.WindSpeedUnits = WindSpeedUnitEnum.kilometersperhour
                                        WeatherParagraph.WindSpeed = windSpeed * 3600 / 1000
                                        strForecast = strForecast & String.Format(", with speeds of {0} kilometers per hour", WeatherParagraph.WindSpeed)
                                    End If
                                Case Else
                                    WeatherParagraph.WindSpeed = windSpeed
                                    strForecast = strForecast & String.Format(", with speeds of {0} {1}", windSpeed, item_WindSpeed_Data.@unit)
                            End Select
                        Catch ex As Exception
                        End Try
                        Try
                            item_Wind_Node = ForecastTimePeriodNode.Descendants(XName.Get("windGust")).FirstOrDefault()
                            If item_Wind_Node IsNot Nothing Then
                                '<windGust gust="1.03">
                                '<description value="breeze" unit="m/s"/>
                                '</windGust>
                                Dim isMetersPerSecond As Boolean = item_Wind_Node.@unit.ToLower = "m/s"
                                Dim gustUnit As String = item_Wind_Node.@unit
                                Dim gusts As Double = Math.Round(Convert.ToDouble(item_Wind_Node.@gust))
                                Dim gustsAsReceived As Double = gusts
                                ' Worked example: a gust of 9.6 rounds to 10 and gives Round(36.0)
                                ' = 36 km/h. British then gives CInt(22.5) = 22 miles per hour,
                                ' since CInt rounds halves to even.
                                Dim windGustsKmph As Double = Math.Round(If(isMetersPerSecond, gusts * 3600.0 / 1000, 0))
                                If settings.Weather.OpenWeatherMapSettings.Units = StationSettings.WeatherUnitsEnum.British Then
                                    gusts = CInt(windGustsKmph * 5 / 8)
                                    isMetersPerSecond = False
                                    gustUnit = "miles per hour"
                                End If
                                ' The rounded gust, in the slot's own unit, must be at least 2
                                ' above the rounded mps speed to be spoken.
                                If gustsAsReceived >= windSpeed + 2 Then

                                    ' When earlier wind text exists the gust is appended as a
                                    ' clause. Otherwise it becomes a standalone sentence, in km/h
                                    ' for m/s, or in the converted or received unit.
                                    If Not (String.IsNullOrWhiteSpace(strForecast)) Then
                                        If isMetersPerSecond Then
                                            strForecast = strForecast & String.Format(", gusting to {0}", windGustsKmph)
                                        Else
                                            strForecast = strForecast & String.Format(", gusting to {0}", gusts)
                                        End If
                                    Else
                                        If isMetersPerSecond Then
                                            strForecast = strForecast & String.Format("Some gusts of wind up to {0} kilometers per hour", windGustsKmph)
                                        Else
                                            strForecast = strForecast & String.Format(", with speeds of {0} {1}", gusts, gustUnit)
                                        End If
                                    End If

                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        ' A slot with no wind text and no qualifying gust adds no wind fragment at
                        ' all.
                        If Not (String.IsNullOrWhiteSpace(strForecast)) Then WeatherComponents.Add(strForecast)


                        item_Symbol_data = ForecastTimePeriodNode.Descendants(XName.Get("clouds")).FirstOrDefault()
                        If item_Symbol_data IsNot Nothing Then
                            ' Forecast clouds use the value attribute, while current conditions
                            ' use name.
                            Document = String.Format("{0}", StrConv(item_Symbol_data.@value, VbStrConv.ProperCase))
                            WeatherComponents.Add(Document)
                        End If
                        Dim item_Precipitation_Data As XElement = ForecastTimePeriodNode.Descendants(XName.Get("precipitation")).FirstOrDefault()
                        ' Only the presence of the precipitation element is tested; its attributes
                        ' are not read.
                        If item_Precipitation_Data IsNot Nothing Then
                            Document = "Some precipitation"
                            WeatherComponents.Add(Document)
                        End If


                        ' The time text follows the current culture.
                        WeatherParagraph.Title = String.Format("{0} {1}", TimeStamp.DayOfWeek.ToString, TimeStamp.ToShortTimeString)
                        ' Uses the same joining as current conditions: lines for the paragraph and
                        ' ".  " for the headline.
                        WeatherParagraph.Value = Join(WeatherComponents.ToArray, "." & vbLf)
                        WeatherParagraphCollection.Add(WeatherParagraph)
                        ' ForecastIndex counts time slots only, not the header paragraph, so the
                        ' headline comes from the first slot.
                        If ForecastIndex = 0 Then report.WeatherHeadline = Join(WeatherComponents.ToArray, ".  ")
                        ForecastIndex += 1
                    Next
                End If

                ' The collection is assigned once it is complete, after every paragraph has been
                ' added.
                report.WeatherParagraphs = WeatherParagraphCollection
                Return report

            Catch ex As Exception
                ' The raw key in the URI is replaced with "***" before the URI goes into the error
                ' text.
                Dim safeUri As String = requestUri.Replace(weatherSettings.OpenWeatherMapSettings.APIKey, "***")
                ' ReportError's returned text becomes both the headline and the only paragraph of
                ' the failure report.
                Dim strDescription As String = ReportError($"reading the OpenWeatherMap weather from '{safeUri}'", ex, silentMode, False)
                Dim failureReport As WeatherReport = Nothing
                Dim FailureParagraph As New WeatherReport.WeatherParagraph With {.Value = strDescription,
                        .Title = String.Format("Could not read the latest weather from {0}", Me.ProviderLongCaption)}
                ' Same dispatcher construction as the missing-key path; Invoke returns only after
                ' failureReport has been assigned.
                Windows.Application.Current.Dispatcher.Invoke(Sub() failureReport = New WeatherReport)
                failureReport.WeatherHeadline = strDescription
                Dim FailureParagraphs As New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)({FailureParagraph})
                failureReport.WeatherParagraphs = FailureParagraphs
                Return failureReport
            End Try
        End Function
    End Class
End Namespace
