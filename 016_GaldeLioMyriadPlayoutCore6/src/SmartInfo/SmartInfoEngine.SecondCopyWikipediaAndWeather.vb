' Fetches Wikipedia text for the selected artist and refreshes weather and traffic data on timers,
' as part of SmartInfoEngine. ReadWikipediaInfoAsync runs two ReadWikipediaPageAsync calls at
' once, one for the full article and one for the intro. Each call fetches JSON from a configured
' URL, takes its "extract" text, removes empty paragraphs and stores the HTML on the
' SmartInfoItem. Each timer handler awaits its read before restarting its timer, and stops
' restarting once the internet service settings are gone. ReadLatestWeatherAsync picks a provider
' from the station settings and publishes the report through the UI dispatcher.
Option Explicit On
Option Infer Off
Option Strict On

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.HardCore
Imports GaldeLio.MyriadCore6.Operations
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseSettings
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo.Weather
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Transactions
Imports System.Windows
Imports System.Windows.Threading

Imports GaldeLio.HardCoreClient6

Namespace SmartInfo

	Partial Public Class SmartInfoEngine
		Implements INotifyPropertyChanged, IDisposable


		''' <summary>
		''' Clears both HTML properties and marks the item as Loading. The level becomes Results if
		''' either page read succeeds. Otherwise it becomes NoResults when an artist name is
		''' selected, or None when there is no artist name.
		''' </summary>
		Private Async Function ReadWikipediaInfoAsync(ByVal info As SmartInfoItem, ByVal ct As CancellationToken, ByVal silentMode As Boolean) As Task(Of Boolean)

			If info Is Nothing Then Return False

			Dim li As SmartInfoItem = info

			li.WikipediaIntroHtml = ""
			li.WikipediaFullHtml = ""

			li.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Loading

			If li.WikipediaPage > "" Then
				Dim osw As Stopwatch = Stopwatch.StartNew

				' Both requests start before either is awaited, so they run concurrently. Each one
				' writes a different property of the item.
				Dim optFull As Task(Of Boolean) = ReadWikipediaPageAsync(info, False, ct)
				Dim optIntro As Task(Of Boolean) = ReadWikipediaPageAsync(info, True, ct)

				Await Task.WhenAll(optFull, optIntro)

				osw.Stop()
				MetricsWatcher.TrackMetric("ReadWikipediaInfoDuration", osw.ElapsedMilliseconds, Nothing)

				' Both tasks have already finished here, so either success is enough. For example,
				' if the intro succeeds and the full article fails, the level is still Results.
				If optFull.Result Or optIntro.Result Then
					li.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Results
					Return True
				End If
			End If

			' Reached when there is no page name or when both reads failed.
			If li.SelectedArtistName > "" Then
				li.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NoResults
				Return False
			End If

			li.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.None
			Return False

		End Function

		''' <summary>
		''' Returns True only when an "extract" element was found and stored. The target property is
		''' cleared first, so any failure leaves it empty. The guard below checks
		''' SelectedArtistName, but the URL is built from WikipediaPage.
		''' </summary>
		Public Async Function ReadWikipediaPageAsync(ByVal info As SmartInfoItem, ByVal fullArticle As Boolean, ByVal ct As CancellationToken) As Task(Of Boolean)

			If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return False

			If info Is Nothing Then Return False

			Dim li As SmartInfoItem = info

			If fullArticle Then
				li.WikipediaFullHtml = ""
			Else
				li.WikipediaIntroHtml = ""
			End If

			If li.SelectedArtistName = "" Then Return False

			Dim serviceURI As String

			If fullArticle Then
				serviceURI = _MyriadDatabaseBasic.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaExtractsRestApiViaArtistName).Url
			Else
				serviceURI = _MyriadDatabaseBasic.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaSummaryRestApiViaArtistName).Url
			End If

			Dim jsonResult As String = Await WebUtilitiesShared.GetURLContentsAsStringAsync($"{serviceURI}{li.WikipediaPage}", ct)

			' Checked after the fetch, so a cancelled read stores nothing.
			If ct.IsCancellationRequested Then Return False

			If jsonResult Is Nothing Then Return False

			Dim result As String = jsonResult

			If result = "" Then Return False


			Try
				' The JSON reply is read as XML and the first "extract" element anywhere in it is
				' used. A parse error returns False through the outer Catch.
				Dim e As XElement = XDocument.Load(System.Runtime.Serialization.Json.JsonReaderWriterFactory.CreateJsonReader(System.Text.Encoding.UTF8.GetBytes(result), System.Xml.XmlDictionaryReaderQuotas.Max)).Descendants(XName.Get("extract", "")).FirstOrDefault
				If e Is Nothing Then Return False

				result = e.Value

				' A closing tag is taken to mean the extract is HTML, so it is parsed and tidied
				' node by node. Otherwise fixed string replacements remove empty paragraphs
				' containing up to three line feeds.
				If result.IndexOf("</") >= 0 Then

					Try
						Dim myDocument As New HtmlAgilityPack.HtmlDocument()
						myDocument.LoadHtml(result)

						' ToList takes a snapshot, so removing nodes inside the loop does not
						' disturb the enumeration. Top-level nodes that carry the mw-empty-elt
						' class, have no text, or have only whitespace are removed.
						For Each nd As HtmlAgilityPack.HtmlNode In myDocument.DocumentNode.ChildNodes.ToList

							If nd.HasClass("mw-empty-elt") = False AndAlso nd.InnerText > "" Then

								If String.IsNullOrWhiteSpace(nd.InnerText.Replace(vbLf, "").Replace(vbCr, "").Replace("<p></p>", "").Trim) Then
									nd.Remove()
								End If

							Else
								nd.Remove()
							End If
						Next

						' If HTML parsing throws, result keeps the raw extract text.
						result = myDocument.DocumentNode.OuterHtml
					Catch ex As Exception
						' do nothing
					End Try

				Else

					result = result.Replace("<p></p>", "").Trim
					result = result.Replace($"<p class=""mw-empty-elt"">{vbLf}</p>", "").Trim
					result = result.Replace($"<p class=""mw-empty-elt"">{vbLf}{vbLf}</p>", "").Trim
					result = result.Replace($"<p class=""mw-empty-elt"">{vbLf}{vbLf}{vbLf}</p>", "").Trim

				End If

				' Strips repeated leading "<p>" tags in any letter case. For example,
				' "<p><p>Text</p>" becomes "Text</p>". Left returns a shorter string for short
				' input, so this check does not throw.
				Do While Left(result, 3).Equals("<p>", StringComparison.InvariantCultureIgnoreCase)
					result = result.Substring(3)
				Loop

				If fullArticle Then
					li.WikipediaFullHtml = result
				Else
					li.WikipediaIntroHtml = result
				End If

				Return True

			Catch ex As Exception
				Return False
			End Try

		End Function


		''' <summary>
		''' Awaiting the read before calling Start means the next tick cannot begin until the
		''' current read has finished. Exceptions are caught here because nothing awaits an Async
		''' Sub.
		''' </summary>
		Private Async Sub _WeatherTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)

			Try
				Await ReadLatestWeatherAsync(True) ' no control returned for data retrieval.

				If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return

				If _WeatherTimer IsNot Nothing Then
					_WeatherTimer.Start()
				End If
			Catch ex As Exception
			End Try

		End Sub

		Private Async Function ReadLatestWeatherAsync(ByVal silentMode As Boolean) As Task(Of Boolean)

			If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return False

			' A negative StationId is passed as 0.
			Dim settings As StationSettings = MyriadDatabaseBasic.GetStationSettings(ModGeneral.Max(StationId, 0), True)

			' With no weather settings, or with the provider set to None, the published report is
			' cleared.
			If settings?.Weather Is Nothing OrElse settings.Weather.Provider = StationSettings.WeatherProviderEnum.None Then
				SmartInfoWeatherReport = Nothing
				Return False
			End If

			If System.Windows.Application.Current?.Dispatcher Is Nothing Then Return False

			' This flag prevents overlapping reads. The Finally block resets it.
			If _ReadingWeatherInProgress Then Return False
			_ReadingWeatherInProgress = True

			Try

				Dim provider As IWeatherProvider = Nothing

				Select Case settings.Weather.Provider
					Case StationSettings.WeatherProviderEnum.UkMetOfficeGovernment
						provider = New UkMetOfficeProvider()
					Case StationSettings.WeatherProviderEnum.WeatherWatcherOnline
						provider = New WeatherWatcherProvider()
					Case StationSettings.WeatherProviderEnum.IoMGovernment
						provider = New IoMGovWeather()
					Case StationSettings.WeatherProviderEnum.OpenWeatherMap
						provider = New OpenWeatherMapProvider()
					Case StationSettings.WeatherProviderEnum.AusBOMGovernment
						provider = New AusBOMProvider()
					Case StationSettings.WeatherProviderEnum.None
						Return True
					Case Else
						' should not get here
				End Select

				WeatherProviderHeading = $"Weather - {provider.ProviderLongCaption}"

				' ConfigureAwait(False) lets the code after this line run off the UI thread. That
				' is why the report is assigned through Application.Current.Dispatcher.
				Dim report As WeatherReport = Await provider.ReadFromSourceAsync(settings, True).ConfigureAwait(False)

				Await Application.Current.Dispatcher.InvokeAsync(Sub()

																	  SmartInfoWeatherReport = report

																  End Sub)

				Return True

			Catch ex As Exception
				' silently fail
			Finally
				_ReadingWeatherInProgress = False
			End Try

			Return True

		End Function


		''' <summary>
		''' Saves the item's WikipediaPage for the selected artist in the full database. The saved
		''' flag is set only when the write reports success. Callers cannot await this method
		''' because it is an Async Sub.
		''' </summary>
		Private Async Sub SetWikipediaPageForArtistAsync()

			If _SmartInfo Is Nothing OrElse _SmartInfo.SelectedArtistId = 0 OrElse _MyriadDatabaseFull Is Nothing Then Return

			Dim li As SmartInfoItem = _SmartInfo
			If li.WikipediaPage = "" Then Return

			Dim ok As Boolean = Await _MyriadDatabaseFull.WriteExternalInfoForArtistAsync(li.SelectedArtistId, MyriadDatabaseBase.ExternalInfoTypesEnum.WikipediaPage, li.WikipediaPage, False)
			If ok Then
				li.WikipediaPageSavedInDatabase = True
			End If

		End Sub

		''' <summary>
		''' Same pattern as the weather timer: the traffic read finishes before the timer is
		''' restarted, and any exception is swallowed.
		''' </summary>
		Private Async Sub _TrafficTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs)

			Try
				Await ReadLatestTrafficAsync(True) ' no control returned for data retrieval.

				If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return

				If _TrafficTimer IsNot Nothing Then
					_TrafficTimer.Start()
				End If
			Catch ex As Exception
			End Try

		End Sub

	End Class

End Namespace
