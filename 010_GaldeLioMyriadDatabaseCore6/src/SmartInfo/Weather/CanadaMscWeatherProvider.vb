' Two weather providers download a remote feed and turn it into a WeatherReport made of a headline
' and a list of paragraphs. The Canadian provider builds a file URL from the station's province
' and site code. It runs the downloaded XML through an XSLT stylesheet embedded in the assembly to
' get the summary, then adds one paragraph per forecast element. The RSS provider loads a
' syndication feed from a configured URL and makes one paragraph per item, enriched by condition,
' atmosphere and wind extension elements. Both catch any failure, pass it to the debug reporter
' and return a one-paragraph report holding the error text instead of throwing.
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Http
Imports System.Reflection
Imports System.ServiceModel.Syndication
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Xml.Xsl

Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6

Namespace SmartInfo.Weather

  Public Class CanadaMscWeatherProvider
    Implements IWeatherProvider
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Const SITE_CODE_URL As String =
     "https://collaboration.cmc.ec.gc.ca/cmc/cmos/public_doc/msc-data/citypage-weather/site_list_en.geojson"

    ''' <summary>
    ''' ReadFromSourceAsync appends "/province/sitecode_language.xml" to this root.
    ''' </summary>
    Private Const URL_ROOT As String =
      "https://dd.weather.gc.ca/citypage_weather/xml"

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
      Get
        Return "CanadaMSC"
      End Get
    End Property

    Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
      Get
        Return "Meteorological Service of Canada"
      End Get
    End Property

    Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
      Get
        Return TimeSpan.FromMinutes(60)
      End Get
    End Property

    ''' <summary>
    ''' Builds the report in three layers: the stylesheet output becomes the headline and is
    ''' repeated as a first "Weather Summary" paragraph, followed by one paragraph per forecast
    ''' element. The same XML text is parsed twice, once for the transform and once as an XDocument.
    ''' </summary>
    Private Function GetWeatherReportFromXml(ByVal xmlText As String, ByVal settings As StationSettings.WeatherSettings.CanadaMSCSettingsClass) As WeatherReport

      Dim transformation As String

      Dim resourceName As String = "GaldeLio.MyriadDatabaseCore6.CanadaMSCWeather.xslt"
      ' The name must match the embedded resource exactly. If it does not, the stream is Nothing
      ' and the StreamReader constructor throws, which reaches the caller's Catch.
      Using resourceStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
        Using reader As StreamReader = New StreamReader(resourceStream)
          transformation = reader.ReadToEnd()
        End Using
      End Using

      ' The stylesheet is loaded and compiled again on every call.
      Dim xsl As XslCompiledTransform = New XslCompiledTransform()

      Using transformationReader As New StringReader(transformation)
        Using reader As XmlReader = XmlReader.Create(transformationReader)
          xsl.Load(reader)
        End Using
      End Using

      Dim results As StringWriter = New StringWriter()
      Using sourceReader As New StringReader(xmlText)
        Using reader As XmlReader = XmlReader.Create(sourceReader)
          ' No XSLT arguments are passed, and the whole output is collected as text in the
          ' StringWriter.
          xsl.Transform(reader, Nothing, results)
        End Using
      End Using

      Dim report As New WeatherReport()

      report.WeatherHeadline = results.ToString()
      report.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)

      report.WeatherParagraphs.Add(New WeatherReport.WeatherParagraph _
      With {.Title = "Weather Summary", .Value = results.ToString()})

      ' Forecast elements are returned in document order, so the earliest periods come first.
      Dim periods As IEnumerable(Of XElement) = XDocument.Parse(xmlText).XPathSelectElements("//siteData/forecastGroup/forecast")
      ' For the current-day setting only the first two forecast elements are kept. If the feed has
      ' fewer, Take returns all of them.
      If settings.Period = StationSettings.CanadaMSCPeriodEnum.CurrentDay Then
        periods = periods.Take(2)
      End If
      For Each period As XElement In periods
        Dim weatherParagraph As New WeatherReport.WeatherParagraph
        ' The null-conditional only covers a missing attribute. A forecast without a period
        ' element throws here, and the whole read fails in the caller's Catch.
        weatherParagraph.Title = period.XPathSelectElement("period").Attribute("textForecastName")?.Value
        ' A forecast without a textSummary leaves the paragraph text as Nothing.
        weatherParagraph.Value = period.XPathSelectElement("textSummary")?.Value
        report.WeatherParagraphs.Add(weatherParagraph)
      Next period

      Return report

    End Function

    Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync

      Dim mscWeatherSettings As StationSettings.WeatherSettings.CanadaMSCSettingsClass
      Await Task.CompletedTask

      mscWeatherSettings = settings.Weather.CanadaMSCSettings

      Dim wr As New WeatherReport

      ' This suffix selects the English file. For example, province AB and site code s0000001 give
      ' URL_ROOT/AB/s0000001_e.xml.
      Const language As String = "e"  '   English
      ' Initialised before the Try so that the error message can still show it if building the URL
      ' fails.
      Dim url As String = ""

      Try

        url = String.Format("{0}/{1}/{2}_{3}.xml", URL_ROOT, mscWeatherSettings.Province.ToString, mscWeatherSettings.SiteCode.Codes, language)

        ' With ResponseHeadersRead the call returns once the headers arrive, so the body must be
        ' read inside this Using while the response is still open.
        Using response As HttpResponseMessage = Await HttpController.Instance.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)

          ' A non-success status throws here and becomes a failure report below.
          response.EnsureSuccessStatusCode()

          wr = Me.GetWeatherReportFromXml(Await response.Content.ReadAsStringAsync(), settings.Weather.CanadaMSCSettings)

        End Using

      Catch ex As Exception
        ' ReportError returns the message text, which is reused for both the headline and the
        ' paragraph. silentMode is passed through to it.
        Dim faultMessage As String = ___BRDebug.ReportError(String.Format(Localisation.My.Resources.WeatherResources.ReadingThe0WeatherFrom1Text, ProviderLongCaption, url), ex, silentMode, False)
        Dim failureParagraph As New WeatherReport.WeatherParagraph With {.Value = faultMessage, .Title = String.Format(Localisation.My.Resources.WeatherResources.CouldNotReadLatestWeatherFrom0Text, ProviderLongCaption)}
        ' The empty report is constructed synchronously on the WPF application dispatcher, so this
        ' path needs Application.Current to exist. It is then filled on the calling thread.
        Dim failureReport As WeatherReport = Nothing : System.Windows.Application.Current.Dispatcher.Invoke(Sub() failureReport = New WeatherReport())
        With failureReport
          .WeatherHeadline = faultMessage
          .WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {failureParagraph}
        End With
        Return failureReport
      End Try

      ' Reached only after a successful download and transform. The placeholder report created
      ' earlier is otherwise replaced by the failure report.
      Return wr

    End Function

  End Class


  Public Class RssFeedCustomProvider
    Implements IWeatherProvider
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
      Get
        Return "MyriadWeatherFeed"
      End Get
    End Property

    Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
      Get
        Return "Myriad Weather XML Feed"
      End Get
    End Property

    Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
      Get
        Return TimeSpan.FromMinutes(60)
      End Get
    End Property

    Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
      ' The paragraph collection is created up front so items can be added directly in the loop.
      Dim wr As New WeatherReport With {.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)}
      Dim url As String = settings.Weather.GenericSettings.Url
      Try

        Dim xmlText As String = Await WebUtilitiesShared.GetURLContentsAsStringAsync(url, Nothing)
        Using feedReader As XmlReader = XmlReader.Create(New StringReader(xmlText))

          Dim sf As SyndicationFeed = SyndicationFeed.Load(feedReader)

          ' A feed without an update time leaves LastUpdatedTime at its minimum value, so the
          ' current time is used instead.
          If sf.LastUpdatedTime.DateTime > Date.MinValue Then
            wr.WeatherLastUpdated = sf.LastUpdatedTime.DateTime
          Else
            wr.WeatherLastUpdated = Date.Now
          End If
          For Each syndicationItem As SyndicationItem In sf.Items

            ' An item without a title gets an empty string rather than Nothing.
            Dim wp As New WeatherReport.WeatherParagraph With {.Title = If(syndicationItem.Title?.Text, "")}

            ' The main item text is the paragraph's default. It is replaced below when a condition
            ' extension exists.
            wp.Value = DbCoreMethods.GetMainTextFromRssFeedItem(syndicationItem)

            ' Returns an empty collection when the item has no matching extension element with
            ' this name and namespace.
            Dim condition As ObjectModel.Collection(Of String) = syndicationItem.ElementExtensions.ReadElementExtensions(Of String)("condition", "http://xml.weather.yahoo.com/ns/rss/1.0")
            If condition.Count > 0 Then
              wp.Value = condition(0) & "°"
              Try
                ' Val reads the leading number and stops at the degree sign, so "21°" gives 21 and
                ' "-3.6°" rounds to -4. Any conversion failure is ignored and leaves the
                ' temperature unset.
                wp.Temperature = CInt(Val(condition(0) & "°"))
                wp.TemperatureUnits = TemperatureUnitEnum.Celsius
              Catch ex As Exception
              End Try
            End If

            Dim atmosphere As ObjectModel.Collection(Of String) = syndicationItem.ElementExtensions.ReadElementExtensions(Of String)("atmosphere", "http://xml.weather.yahoo.com/ns/rss/1.0")
            If atmosphere.Count > 0 Then
              ' For atmosphere "65", Humidity becomes 65 and " | Humidity: 65%" is appended. This
              ' conversion is not guarded, so an overflowing value fails the whole feed.
              wp.Humidity = CInt(Val(atmosphere(0)))
              wp.Value &= " | Humidity: " & atmosphere(0) & "%"
            End If

            Dim wind As ObjectModel.Collection(Of String) = syndicationItem.ElementExtensions.ReadElementExtensions(Of String)("wind", "http://xml.weather.yahoo.com/ns/rss/1.0")
            If wind.Count > 0 Then
              ' The wind value is handled the same way as humidity, appending " | Wind Speed: ...
              ' km/h".
              wp.WindSpeed = CInt(Val(wind(0)))
              wp.Value &= " | Wind Speed: " & wind(0) & " km/h"
            End If

            wr.WeatherParagraphs.Add(wp)

          Next syndicationItem

        End Using
      Catch ex As Exception
        ' Unlike the Canadian provider, the message names only the URL, not the provider caption.
        Dim faultMessage As String = ___BRDebug.ReportError(String.Format(Localisation.My.Resources.WeatherResources.ReadingWeatherFrom0Text, url), ex, silentMode, False)
        Dim failureParagraph As New WeatherReport.WeatherParagraph With {.Value = faultMessage, .Title = String.Format(Localisation.My.Resources.WeatherResources.CouldNotReadLatestWeatherFrom0Text, ProviderLongCaption)}
        Dim failureReport As WeatherReport = Nothing : System.Windows.Application.Current.Dispatcher.Invoke(Sub() failureReport = New WeatherReport())
        With failureReport
          .WeatherHeadline = faultMessage
          .WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {failureParagraph}
        End With
        Return failureReport
      End Try

      Return wr

    End Function

  End Class

End Namespace
