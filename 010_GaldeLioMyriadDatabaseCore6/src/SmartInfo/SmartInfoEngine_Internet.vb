' Fetches artist text from a Wikipedia-style API and cleans it into display HTML, refreshes the
' station weather report from a timer, and saves an artist's Wikipedia page name or Bluesky handle
' through the media engine. ReadWikipediaPageAsync writes its result, or an error paragraph, back
' into the SmartInfoItem it is given. Weather reads are serialised by
' _ReadingWeatherInProgressSemaphore, and the timer handler restarts _WeatherTimer only after its
' read has completed. The fetched report is assigned on the WPF dispatcher thread.
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather
Imports HtmlAgilityPack

Namespace SmartInfo

Partial Public Class SmartInfoEngine
	Implements INotifyPropertyChanged, IDisposable

	''' <summary>
	''' Returns False when settings or the item are missing, the artist name is empty, the read is
	''' cancelled, the response is empty or no extract element exists. It returns True otherwise,
	''' including when parsing threw and an error paragraph was stored instead.
	''' </summary>
	Public Async Function ReadWikipediaPageAsync(ByVal info As SmartInfoItem, ByVal fullArticle As Boolean, ByVal ct As Threading.CancellationToken) As Task(Of Boolean)
		If Me.MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing OrElse info Is Nothing Then
			Return False
		End If
		Dim InfoToUse As SmartInfoItem = info

		' The target field is cleared first so that text from an earlier artist does not remain
		' after an early return.
		If fullArticle Then
			InfoToUse.WikipediaFullHtml = ""
		Else
			InfoToUse.WikipediaIntroHtml = ""
		End If

		If InfoToUse.SelectedArtistName = "" Then
			Return False
		End If

		Dim BaseHTMLURL As String
		If fullArticle Then
			BaseHTMLURL = _MyriadDatabaseBasic.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaArtistInfoFullBaseHTML).Url
		Else
			BaseHTMLURL = _MyriadDatabaseBasic.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaArtistInfoIntroBase).Url
		End If
		' The page name is appended to the base URL as it stands, with no encoding here.
		Dim ReadURL As String = BaseHTMLURL & InfoToUse.WikipediaPage


		Dim Response As String = Await WebUtilitiesShared.GetURLContentsAsStringAsync(ReadURL, ct)
		If ct.IsCancellationRequested Or Response = "" Then
			Return False
		End If

		Try
			Dim TempDocument As XDocument = XDocument.Parse(Response)

			' The response is parsed as XML and only the first "extract" element is used.
			Dim Extract As XElement = (From el As XElement In TempDocument.Descendants("extract")).FirstOrDefault
			If Extract Is Nothing Then
				Return False
			End If

			Dim ExtractValue As String = Extract.Value

			' Text containing a closing tag is parsed as HTML node by node. Otherwise only exact
			' empty-paragraph strings with one to three line feeds are removed.
			If ExtractValue.IndexOf("</") >= 0 Then

				' If HTML parsing throws, the extract is used unmodified.
				Try
					Dim NewDoc As New HtmlDocument
					NewDoc.LoadHtml(ExtractValue)
					For Each innernode As HtmlNode In NewDoc.DocumentNode.ChildNodes.ToList()
						' A node is kept only if it lacks the mw-empty-elt class and has text that
						' is not just line breaks, whitespace or empty paragraph markup.
						If Not innernode.HasClass("mw-empty-elt") AndAlso innernode.InnerText > "" Then
							' Keep this node.
							If String.IsNullOrWhiteSpace(innernode.InnerText.Replace(vbLf, "").Replace(vbCr, "").Replace("<p></p>", "").Trim) Then
								innernode.Remove()
							End If
						Else
							innernode.Remove()
						End If
					Next
					ExtractValue = NewDoc.DocumentNode.OuterHtml
				Catch ex As Exception
				End Try
			Else
				ExtractValue = ExtractValue.Replace("<p></p>", "").Trim
				ExtractValue = ExtractValue.Replace($"<p class=""mw-empty-elt"">{vbLf}</p>", "").Trim
				ExtractValue = ExtractValue.Replace($"<p class=""mw-empty-elt"">{vbLf}{vbLf}</p>", "").Trim
				ExtractValue = ExtractValue.Replace($"<p class=""mw-empty-elt"">{vbLf}{vbLf}{vbLf}</p>", "").Trim
			End If

			' Leading "<p>" tags are stripped repeatedly, so "<p><p>Text</p>" becomes "Text</p>".
			Do While Left(ExtractValue, 3).Equals("<p>", StringComparison.InvariantCultureIgnoreCase)
				ExtractValue = ExtractValue.Substring(3)
			Loop

			' OutOfPub is True unless the engines run in remote edit server mode, and is passed on
			' to ProcessHtml.
			Dim OutOfPub As Boolean = Not SmartInfoEngines.RemoteEditServerMode

			ExtractValue = DbCoreMethods.ProcessHtml(ExtractValue, _MyriadDatabaseFull?.CurrentUser?.Preferences?.Layout?.ShowLargeFonts, New System.Windows.Media.FontFamily("Segoe UI"), OutOfPub)

			If fullArticle Then
				InfoToUse.WikipediaFullHtml = ExtractValue
			Else
				InfoToUse.WikipediaIntroHtml = ExtractValue
			End If
		Catch ex As Exception
			' The message is wrapped in a paragraph so it renders in the same HTML field as a
			' normal extract.
			Dim ErrorText = $"<p>{String.Format(GaldeLio.Localisation.My.Resources.InternetResources.ResponseFromWikipediaApiCouldBeUnderstoodColonValueText, ex.Message)}</p>"
			If fullArticle Then
				InfoToUse.WikipediaFullHtml = ErrorText
			Else
				InfoToUse.WikipediaIntroHtml = ErrorText
			End If
		End Try

		Return True

	End Function

	Private Async Sub _WeatherTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _WeatherTimer.Elapsed
		Try

			' Passing True makes this wait up to 20 seconds for a read already in progress instead
			' of giving up at once.
			Await Me.ReadLatestWeatherAsync(True)

			' If internet services are no longer configured, the timer is not restarted, so
			' periodic refresh stops.
			If Me.MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then
				Return
			End If

			If _WeatherTimer IsNot Nothing Then
				_WeatherTimer.Start()
			End If


		Catch ex As Exception

		End Try
	End Sub

	Friend Async Function ReadLatestWeatherAsync(ByVal waitForAnyExistingRead As Boolean) As Task(Of Boolean)
		If Me.MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then
			Return False
		End If

		' A negative StationId is clamped to 0 before the lookup.
		Dim StationSettings As StationSettings = Me.MyriadDatabaseBasic.GetStationSettings(Max(Me.StationId, 0), True)
		' With no weather provider configured, any earlier report is cleared.
		If StationSettings Is Nothing OrElse StationSettings.Weather Is Nothing OrElse StationSettings.Weather.Provider = StationSettings.WeatherProviderEnum.None Then
			Me.SmartInfoWeatherReport = Nothing
			Return False
		End If

		If System.Windows.Application.Current?.Dispatcher Is Nothing Then
			Return False
		End If

		' WaitAsync(0) takes the lock only if it is free. When busy and waiting is requested, it
		' waits up to 20 seconds, releases the lock at once, and reports whether a report now
		' exists.
		If Not Await _ReadingWeatherInProgressSemaphore.WaitAsync(0) Then
			If waitForAnyExistingRead Then
				If Await _ReadingWeatherInProgressSemaphore.WaitAsync(Timespan.FromSeconds(20)) Then
					_ReadingWeatherInProgressSemaphore.Release()
					Return (Me.SmartInfoWeatherReport IsNot Nothing)
				End If
			End If
			Return False
		End If

		Try
			Dim WeatherReport As WeatherReport

			Dim Provider As IWeatherProvider = Me.GetNewWeatherProvider(StationSettings)
			If Provider Is Nothing Then
				' No provider returns True and leaves the report unchanged, and the Finally block
				' still releases the semaphore.
				Return True
			End If

			Me.WeatherProviderHeading = $"Weather - {Provider.ProviderLongCaption}"

			' ConfigureAwait(False) lets the continuation run off the UI thread, so the property
			' is set through the dispatcher.
			WeatherReport = Await Provider.ReadFromSourceAsync(StationSettings, True).ConfigureAwait(False)
			Await System.Windows.Application.Current.Dispatcher.InvokeAsync(
			 Sub()
				 Me.SmartInfoWeatherReport = WeatherReport

			 End Sub)

			Return True
		Catch ex As Exception
			Return False
		Finally
			_ReadingWeatherInProgressSemaphore.Release()
		End Try
	End Function


	''' <summary>
	''' An Async Sub cannot be awaited. It stores the page name against the selected artist, marks
	''' it saved on success, and otherwise shows a warning box.
	''' </summary>
	Private Async Sub SetWikipediaPageForArtistAsync()
		If _SmartInfo Is Nothing OrElse _SmartInfo.SelectedArtistId = 0 OrElse _MyriadDatabaseFull Is Nothing Then
			Return
		End If

		Dim artistInfo As SmartInfoItem = _SmartInfo
		If artistInfo.WikipediaPage = "" Then
			Return
		End If

		Dim ReturnInfo As BooleanResult = Await _MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(artistInfo.SelectedArtistId, GaldeLio.MyriadMediaEngineCore6.ArtistExternalInfo.ExternalInfoTypesEnum.WikipediaPage, artistInfo.WikipediaPage)

		If ReturnInfo.IsSuccess Then
			artistInfo.WikipediaPageSavedInDatabase = True
		Else
			System.Windows.MessageBox.Show($"{ReturnInfo?.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
		End If
	End Sub



	''' <summary>
	''' Mirrors the Wikipedia save, but writes the Bluesky handle as a different external-info type.
	''' </summary>
	Private Async Sub SetBlueskyHandleForArtistAsync()
		If _SmartInfo Is Nothing OrElse _SmartInfo.SelectedArtistId = 0 OrElse _MyriadDatabaseFull Is Nothing Then
			Return
		End If

		Dim artistInfo As SmartInfoItem = _SmartInfo

		If artistInfo.BlueskyHandle = "" Then
			Return
		End If

		Dim ReturnInfo As BooleanResult = Await _MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(artistInfo.SelectedArtistId, GaldeLio.MyriadMediaEngineCore6.ArtistExternalInfo.ExternalInfoTypesEnum.BlueskyHandle, artistInfo.BlueskyHandle)
		If ReturnInfo.IsSuccess Then
			artistInfo.BlueskyHandleSavedInDatabase = True
		Else
			System.Windows.MessageBox.Show($"{ReturnInfo?.FailOrExceptionMessage()}", ___BRGeneral.GetApplicationTitle(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
		End If
	End Sub


End Class
End Namespace
