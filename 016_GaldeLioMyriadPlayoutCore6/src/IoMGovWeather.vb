' Downloads the Isle of Man Government weather RSS feeds and turns them into one WeatherReport.
' ReadFromSourceAsync starts one background task for each forecast type enabled in the station
' settings. Each task gets its feed URL from the UrlAttribute on the enum member and adds the
' parsed feed to a shared concurrent bag. After all tasks finish, the results are sorted by enum
' order. Each item summary is stripped of HTML and split into lines by FormatWeatherText, and the
' newest feed pubDate becomes the report's update time.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo.Weather
Imports HtmlAgilityPack

Public Class IoMGovWeather
  Implements IWeatherProvider

  ''' <summary>
  ''' Model a Weather URL into a Description
  ''' </summary>
  Private Class UrlAttribute
    Inherits ComponentModel.DescriptionAttribute
    ''' <summary>
    ''' The URL is stored as the DescriptionAttribute text, so a FirstAttribute lookup filtered on
    ''' this subclass returns the URL through its Description property.
    ''' </summary>
    Public Sub New(url As String)
      MyBase.New(url)
    End Sub
  End Class

  ''' <summary>
  ''' Model the different forms of Weather in GOV.IM to a RSS-reference
  ''' </summary>
  Private Enum WeatherTypeEnum
    ''' <summary>
    ''' Declaration order matters: results are sorted by the enum's integer value. That order sets
    ''' the order of the paragraphs and which paragraph becomes the headline.
    ''' </summary>
    <ComponentModel.Description("Current forecast")>
    <UrlAttribute("https://www.gov.im/weather/RssCurrentForecast")>
    CurrentForecast
    <ComponentModel.Description("Current shipping forecast")>
    <UrlAttribute("https://www.gov.im/weather/current-shipping-forecast/RssCurrentShippingForecast")>
    CurrentShippingForecast
    <ComponentModel.Description("5-day forecast")>
    <UrlAttribute("https://www.gov.im/weather/5-day-forecast/Rss5DayForecast")>
    FiveDayForecast
    <ComponentModel.Description("5-day coastal forecast")>
    <UrlAttribute("https://www.gov.im/weather/5-day-coastal-forecast/Rss5DayShippingForecast")>
    FiveDayShippingForecast
  End Enum

  Private _ProviderReference As String = "www.gov.im"
  Private _ProviderLongCaption As String = "Isle Of Man Government"
  Private _ProviderShortCaption As String = "Weather"

  ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
    Get
      Return _ProviderReference
    End Get
  End Property

  ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
    Get
      Return _ProviderLongCaption
    End Get
  End Property

  ReadOnly Property ProviderShortCaption As String Implements IWeatherProvider.ProviderShortCaption
    Get
      Return _ProviderShortCaption
    End Get
  End Property

  ''' <summary>
  ''' Sanitise weather data of unwanted formatting.
  ''' </summary>
  ''' <param name="input">String to sanitise</param>
  ''' <param name="type">Forecast type</param>
  Private Function FormatWeatherText(input As String, type As WeatherTypeEnum) As String
    ' Detect already formatted entry
    If String.IsNullOrWhiteSpace(input) Then Return ""
    ' Input with no closing tag is returned as it is, so it skips every normalisation step below.
    If input.IndexOf("</") < 0 Then Return input
    Dim output As String = ""
    ' Remove HTML
    Dim doc As HtmlDocument = New HtmlDocument()
    doc.LoadHtml(input)
    ' SelectNodes returns Nothing when no text nodes match, so an empty sequence is used in its
    ' place.
    For Each node As HtmlNode In If(doc.DocumentNode.SelectNodes("//text()"), Enumerable.Empty(Of HtmlNode)())
      ' Putting each text node on its own line keeps adjacent nodes apart; step 1 then collapses
      ' these breaks to single spaces.
      output &= node.InnerText.Trim & Environment.NewLine
    Next
    'Three steps to normalise whitespace
    ' 1) Convert multiple whitespace to just one space
    output = Regex.Replace(output, "\s+", " ")
    ' 2) Insert line-break after every full stop, except in measurements such as '1.5m'
    Dim pattern As String
    pattern = "\."
    ' The lambda checks indices against output as it was before the replacement. For example, in
    ' "seas 1.5m. Rain", the dot in 1.5m is followed by a digit and then 'm', so no break is added
    ' there. The dot after 'm' gets a break, and the space left after it is removed further down.
    output = Regex.Replace(output, pattern, Function(m) If(m.Index >= output.Length - 1, m.ToString, If(Char.IsDigit(CChar(output.Substring(m.Index + 1, 1))) AndAlso output.Substring(m.Index + 2, 1) = "m", m.ToString, m.ToString & Environment.NewLine)))
    ' 3) Insert line-break after every 'Dddday, DD Month YYYY'
    If type = WeatherTypeEnum.FiveDayForecast OrElse type = WeatherTypeEnum.FiveDayShippingForecast Then
      ' Matches a capital from the listed set, 2 to 5 word characters and "day", then a comma, a 1
      ' or 2 digit day, a 3 to 9 letter month word, a 4 digit year and a trailing space. Each
      ' match gets a blank line before it and a break after it.
      pattern = "[MTWFSS]\w{2,5}day, \d{1,2} \w{3,9} \d{4} "
      output = Regex.Replace(output, pattern, Function(m) Environment.NewLine & Environment.NewLine & m.ToString & Environment.NewLine)
      output = output.Replace("Today", "Today" & Environment.NewLine)
      output = output.Replace("Tomorrow", Environment.NewLine & Environment.NewLine & "Tomorrow" & Environment.NewLine)
    End If
    output = output.Replace("Outlook", Environment.NewLine & "Outlook" & Environment.NewLine)
    output = output.Replace("Warning ", Environment.NewLine & "Warning ")
    ' Removes the single spaces that step 1 left at the start of lines.
    output = output.Replace(Environment.NewLine & " ", Environment.NewLine)
    ' Caps runs of newlines. For example, five newlines become three here, then two on the next
    ' line.
    output = output.Replace(StrDup(4, Environment.NewLine), StrDup(2, Environment.NewLine))
    output = output.Replace(StrDup(3, Environment.NewLine), StrDup(2, Environment.NewLine))
    output = output & Environment.NewLine
    ' Entities are decoded only after the regex work, so decoded characters cannot change the
    ' pattern matching.
    Return Net.WebUtility.HtmlDecode(output)
  End Function

  ''' <summary>
  ''' Pairs each feed with its type, because items taken from the bag come back in no fixed order.
  ''' </summary>
  Private Class WeatherResults
    Public Type As WeatherTypeEnum
    Public Feed As System.ServiceModel.Syndication.SyndicationFeed
  End Class

  Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
    ' Returns Nothing, not an empty report, when no feed type is enabled.
    If Not (settings.Weather.IoMGovWeatherSettings.UseCurrentForecast OrElse
            settings.Weather.IoMGovWeatherSettings.UseCurrentShippingForecast OrElse
            settings.Weather.IoMGovWeatherSettings.Use5DayForecast OrElse
            settings.Weather.IoMGovWeatherSettings.Use5DayShippingForecast) Then Return Nothing
    Dim output As WeatherReport = Nothing

    'Get news in a streamed manner, in parallel threads
    Dim bag As New Concurrent.ConcurrentBag(Of WeatherResults)
    Dim tasks As New List(Of Task)
    ' Every exception is caught and logged here, so one failing feed cannot fault WhenAll. The url
    ' starts empty so the log message still works if the attribute lookup fails.
    Dim load_news As Action(Of WeatherTypeEnum) = Sub(type As WeatherTypeEnum)
                                                    Dim url As String = ""
                                                    Try
                                                      'Get URL of feed from Weathertype
                                                      url = EnumFunctions.FirstAttribute(Of IoMGovWeather.UrlAttribute)(type).Description

                                                      'Read the news-feed
                                                      Using reader = System.Xml.XmlReader.Create(url)
                                                        bag.Add(New WeatherResults With {.Feed = System.ServiceModel.Syndication.SyndicationFeed.Load(reader), .Type = type})
                                                      End Using
                                                    Catch ex As Exception
                                                      ___BRDebug.Append2(___BRDebug.DebugMode, String.Format("Error loading Weather from URL {0}: {1}", url, ex.Message))
                                                    End Try
                                                  End Sub

    If settings.Weather.IoMGovWeatherSettings.UseCurrentForecast Then tasks.Add(Task.Run(Sub() load_news(IoMGovWeather.WeatherTypeEnum.CurrentForecast)))
    If settings.Weather.IoMGovWeatherSettings.UseCurrentShippingForecast Then tasks.Add(Task.Run(Sub() load_news(IoMGovWeather.WeatherTypeEnum.CurrentShippingForecast)))
    If settings.Weather.IoMGovWeatherSettings.Use5DayForecast Then tasks.Add(Task.Run(Sub() load_news(IoMGovWeather.WeatherTypeEnum.FiveDayForecast)))
    If settings.Weather.IoMGovWeatherSettings.Use5DayShippingForecast Then tasks.Add(Task.Run(Sub() load_news(IoMGovWeather.WeatherTypeEnum.FiveDayShippingForecast)))

    Try
      Await Task.WhenAll(tasks.ToArray)

      output = New WeatherReport

      For Each item In bag.OrderBy(Function(r) CInt(r.Type))
        Try
          ' pubDate is read as a channel element extension and parsed in RFC 1123 ("r") format. A
          ' missing or unparsable date is ignored, and the latest date across all feeds is kept.
          Dim dt As Date = Xml.XmlConvert.ToDateTime(item.Feed.ElementExtensions.ReadElementExtensions(Of String)("pubDate", "")(0), "r")
          If dt > output.WeatherLastUpdated Then output.WeatherLastUpdated = dt
        Catch ex As Exception

        End Try
        For Each e In item.Feed.Items
          Dim entry As New WeatherReport.WeatherParagraph
          entry.Title = item.Type.EnumDescription
          ' A feed item without a summary passes Nothing, which FormatWeatherText turns into an
          ' empty string.
          entry.Value = FormatWeatherText(e.Summary?.Text, item.Type)
          ' The collection is created lazily, so it stays Nothing when no feed returned any items.
          If output.WeatherParagraphs Is Nothing Then
            output.WeatherParagraphs = New ObservableCollection(Of WeatherReport.WeatherParagraph)
          End If
          output.WeatherParagraphs.Add(entry)
        Next
      Next
      If output.WeatherParagraphs IsNot Nothing Then
        ' The headline is the first item of the lowest-ordered feed that loaded.
        output.WeatherHeadline = output.WeatherParagraphs(0).Value
      Else
        ' With no items at all, the headline falls back to the provider captions, giving "Isle Of
        ' Man Government Weather".
        output.WeatherHeadline = String.Format("{0} {1}", ProviderLongCaption, ProviderShortCaption)
      End If
    Catch ex As Exception
      ___BRDebug.Append2(___BRDebug.DebugMode, String.Format("Error reading Weather from {0}: {1}", ProviderLongCaption, ex.Message))
    End Try
    Return output

  End Function

End Class
