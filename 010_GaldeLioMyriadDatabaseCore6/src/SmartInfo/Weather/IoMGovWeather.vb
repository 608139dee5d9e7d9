' Downloads the Isle of Man Government weather RSS feeds and turns them into one WeatherReport.
' Each kind of forecast is an enum value whose attributes carry both its display title and its
' feed URL. ReadFromSourceAsync loads the enabled kinds in parallel into a shared concurrent bag,
' then puts them back in enum order, keeps the newest pubDate, and turns each feed item into a
' paragraph through FormatWeatherText. A feed that fails to load is logged and left out, so the
' report holds whatever feeds did load.
Imports GaldeLio.Common6.ClassExtensionMethods
Imports System.ServiceModel.Syndication
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports System.Net
Imports HtmlAgilityPack
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports System.Threading.Tasks

Namespace SmartInfo.Weather

    Public Class IoMGovWeather
        Implements IWeatherProvider

        Private _ProviderReference As String = "www.gov.im"
        Private _ProviderLongCaption As String = "Isle Of Man Government"
        Private _RefreshInterval As TimeSpan = TimeSpan.FromMinutes(60)

        ''' <summary>
        ''' Deriving from DescriptionAttribute lets the URL be read back through the Description
        ''' property, using the same attribute lookup as the display title.
        ''' </summary>
        Private Class UrlAttribute 'parent class
            Inherits DescriptionAttribute
            Public Sub New(ByVal url As String)
                MyBase.New(url)
            End Sub
        End Class

        ''' <summary>
        ''' Declaration order matters because results are sorted by the enum's integer value, so
        ''' paragraphs come out in this order whichever download finishes first.
        ''' </summary>
        Private Enum WeatherTypeEnum
            <Description("Current forecast"), UrlAttribute("https://www.gov.im/weather/RssCurrentForecast")> CurrentForecast
            <Description("Current shipping forecast"), UrlAttribute("https://www.gov.im/weather/current-shipping-forecast/RssCurrentShippingForecast")> CurrentShippingForecast
            <Description("5-day forecast"), UrlAttribute("https://www.gov.im/weather/5-day-forecast/Rss5DayForecast")> FiveDayForecast
            <Description("5-day coastal forecast"), UrlAttribute("https://www.gov.im/weather/5-day-coastal-forecast/Rss5DayShippingForecast")> FiveDayShippingForecast
        End Enum

        ''' <summary>
        ''' Pairs a loaded feed with its kind, because items reach the bag in completion order and
        ''' must be re-sorted and titled afterwards.
        ''' </summary>
        Private Class WeatherResults
            Public Type As WeatherTypeEnum
            Public Feed As SyndicationFeed
        End Class

        Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
            Get
                Return _ProviderReference
            End Get
        End Property

        Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
            Get
                Return _ProviderLongCaption
            End Get
        End Property

        Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
            Get
                Return _RefreshInterval
            End Get
        End Property

        ''' <summary>
        ''' Returns plain text with one sentence per line, and day headers set apart for the
        ''' five-day kinds; the result always ends with a line break and has HTML entities decoded.
        ''' </summary>
        Private Function FormatWeatherText(input As String, type As WeatherTypeEnum) As String

            If String.IsNullOrWhiteSpace(input) Then Return ""

            'some sources give the text in HTML, so make a pass at stripping the HTML tags
            If input.IndexOf("</") < 0 Then Return input
            Dim FormatResult = ""

            Dim doc As New HtmlAgilityPack.HtmlDocument()
            doc.LoadHtml(input)
            ' SelectNodes returns Nothing when there are no text nodes, so an empty sequence
            ' stands in and the loop simply does no work.
            For Each node As HtmlNode In If(doc.DocumentNode.SelectNodes("//text()"), Enumerable.Empty(Of HtmlNode)())
                FormatResult &= node.InnerText.Trim & Environment.NewLine
            Next
            'All other Weather readers except gov.im pull the data from the XML itself, which
            'can contain carriage returns that need to be converted to spaces.
            FormatResult = Regex.Replace(FormatResult, "\s+", " ")

            Dim Pattern As String = "\."
            ' The lambda's indexes refer to the string before replacement, since FormatResult is
            ' not reassigned until Replace returns. A full stop followed by a digit and then "m",
            ' as in "1.5m", is kept inline, and so is a full stop that is the last character.
            FormatResult = Regex.Replace(FormatResult, Pattern,
                Function(m As Match)
                    If m.Index >= FormatResult.Length - 1 Then
                        Return m.ToString
                    ElseIf Char.IsDigit(CChar(FormatResult.Substring(m.Index + 1, 1))) AndAlso (FormatResult.Substring(m.Index + 2, 1) = "m") Then
                        Return m.ToString
                    Else
                        Return m.ToString() & Environment.NewLine
                    End If
                End Function)

            ' For five-day kinds, a header made of a weekday, day number, month name and
            ' four-digit year followed by a space gets a blank line before it and a line break
            ' after it.
            If type = WeatherTypeEnum.FiveDayForecast OrElse type = WeatherTypeEnum.FiveDayShippingForecast Then
                'Header, plus a line break for each day to be mentioned
                Pattern = "[MTWFSS]\w{2,5}day, \d{1,2} \w{3,9} \d{4} "
                FormatResult = Regex.Replace(FormatResult, Pattern, Function(m As Match) Environment.NewLine & Environment.NewLine & m.ToString & Environment.NewLine)
                FormatResult = FormatResult.Replace("Today", "Today" & Environment.NewLine)
                FormatResult = FormatResult.Replace("Tomorrow", Environment.NewLine & Environment.NewLine & "Tomorrow" & Environment.NewLine)

            End If

            FormatResult = FormatResult.Replace("Outlook", Environment.NewLine & "Outlook" & Environment.NewLine)
            FormatResult = FormatResult.Replace("Warning ", Environment.NewLine & "Warning ")

            ' These cleanup passes drop the space left at the start of each line, then shrink runs
            ' of four and then three line breaks down to two.
            FormatResult = FormatResult.Replace(Environment.NewLine & " ", Environment.NewLine)
            FormatResult = FormatResult.Replace(StrDup(4, Environment.NewLine), StrDup(2, Environment.NewLine))
            FormatResult = FormatResult.Replace(StrDup(3, Environment.NewLine), StrDup(2, Environment.NewLine))

            FormatResult &= Environment.NewLine
            ' Decoding comes last so that entities such as &amp; cannot disturb the pattern
            ' matching above.
            Return System.Net.WebUtility.HtmlDecode(FormatResult)

        End Function

        ''' <summary>
        ''' Returns Nothing when no feed is enabled or when an error occurs before the report is
        ''' created; otherwise it returns a report, which may have no paragraphs.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) _
          Implements IWeatherProvider.ReadFromSourceAsync

            If Not (settings.Weather.IoMGovWeatherSettings.UseCurrentForecast OrElse
                    settings.Weather.IoMGovWeatherSettings.UseCurrentShippingForecast OrElse
                    settings.Weather.IoMGovWeatherSettings.Use5DayForecast OrElse
                    settings.Weather.IoMGovWeatherSettings.Use5DayShippingForecast) Then

                Return Nothing

            End If

            Dim Result As WeatherReport = Nothing
            ' A concurrent bag is used because each download task adds its result from its own
            ' thread-pool thread.
            Dim ResultsBag As New Concurrent.ConcurrentBag(Of WeatherResults)
            Dim tasks As New List(Of Task)
            ' Failures are caught inside each task, so one bad feed never faults Task.WhenAll; the
            ' empty url is what the log shows if reading the attribute itself fails.
            Dim action As Action(Of WeatherTypeEnum) =
                Sub(type)
                    Dim url As String = ""
                    Try
                        url = type.FirstAttribute(Of UrlAttribute).Description
                        Using reader As XmlReader = XmlReader.Create(url)
                            ResultsBag.Add(New WeatherResults With {
                                .Feed = SyndicationFeed.Load(reader),
                                .Type = type
                            })
                        End Using
                    Catch ex As Exception
                        ___BRDebug.Append2(___BRDebug.DebugMode, $"Error loading Weather from URL {url}: {ex.Message}")
                    End Try
                End Sub

            Try
                If settings.Weather.IoMGovWeatherSettings.UseCurrentForecast Then tasks.Add(Task.Run(Sub() action(WeatherTypeEnum.CurrentForecast)))
                If settings.Weather.IoMGovWeatherSettings.UseCurrentShippingForecast Then tasks.Add(Task.Run(Sub() action(WeatherTypeEnum.CurrentShippingForecast)))
                If settings.Weather.IoMGovWeatherSettings.Use5DayForecast Then tasks.Add(Task.Run(Sub() action(WeatherTypeEnum.FiveDayForecast)))
                If settings.Weather.IoMGovWeatherSettings.Use5DayShippingForecast Then tasks.Add(Task.Run(Sub() action(WeatherTypeEnum.FiveDayShippingForecast)))

                Await Task.WhenAll(tasks.ToArray())

                Result = New WeatherReport

                ' Sorting by the enum's integer value restores declaration order, which in turn
                ' fixes the paragraph order and the headline.
                For Each Results In ResultsBag.OrderBy(Function(r) CInt(r.Type))
                    Try
                        ' pubDate is read from the feed's extension elements and parsed in RFC
                        ' 1123 format ("r"). A missing or unparsable date is ignored, and across
                        ' feeds only the latest timestamp is kept.
                        Dim ts As DateTime = XmlConvert.ToDateTime(Results.Feed.ElementExtensions.ReadElementExtensions(Of String)("pubDate", "")(0), "r")
                        If ts > Result.WeatherLastUpdated Then
                            Result.WeatherLastUpdated = ts
                        End If
                    Catch ex As Exception
                        'Do nothing
                    End Try

                    For Each item As SyndicationItem In Results.Feed.Items
                        Dim wx As New WeatherReport.WeatherParagraph With {
                            .Title = Results.Type.EnumDescription,
                            .Value = FormatWeatherText(item.Summary?.Text, Results.Type)
                        }
                        ' The collection is created only when the first item arrives, so Nothing
                        ' afterwards means that no feed produced any items.
                        If Result.WeatherParagraphs Is Nothing Then Result.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
                        Result.WeatherParagraphs.Add(wx)
                    Next

                Next

                If Not Result.WeatherParagraphs Is Nothing Then
                    ' The headline is the first paragraph's text, which comes from the
                    ' lowest-ordered enabled kind that returned items; with no items it falls back
                    ' to the provider caption.
                    Result.WeatherHeadline = Result.WeatherParagraphs(0).Value
                Else
                    Result.WeatherHeadline = $"{Me.ProviderLongCaption}"
                End If
            Catch ex As Exception
                ' An exception after the report has been created still returns the partly filled
                ' report.
                ___BRDebug.Append2(___BRDebug.DebugMode, $"Error reading Weather from {Me.ProviderLongCaption}: {ex.Message}")
            End Try

            Return Result
        End Function

    End Class

End Namespace
