' Wraps a remote music pool's HTTP API: signing in, refreshing a bearer token, listing releases,
' genres and tracks by date, searching, and downloading audio files to disk. State is shared
' through the public credential properties. SignInAsync fills UserId, ApiKey, ApiSecret,
' AccessToken and its expiry, while AuthenticateAsync refreshes only the token pair. Each data
' call first runs EnsureValidBearerAsync and then ApplyBearer, so SignInAsync, or setting the user
' id, key and secret by hand, must come before any data call. Non-success responses become
' PromoOnlyApiException with the status and raw body, and JSON is parsed with Newtonsoft.Json.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Net.Http.Headers
Imports System.Web
Imports GaldeLio.Common6.Enumerations
Imports Newtonsoft.Json
Imports System.Threading.Tasks

Namespace PromoOnly
	Public NotInheritable Class PromoOnlyClient
		Implements IDisposable

		''' <summary>
		''' Used by every request; it is either injected by the caller or created in the
		''' constructor.
		''' </summary>
		Private ReadOnly _Http As HttpClient
		Private ReadOnly _DisposeHttp As Boolean 'True if we created _Http and must dispose it

		''' <summary>
		''' Root for the API endpoints; previews and file downloads use other hosts built elsewhere
		''' in this class.
		''' </summary>
		Const ApiBase As String = "https://api.promoonly.com"

		' Credentials after SignInAsync (or set manually if you already have them)
		Public Property UserId As Integer?
		Public Property ApiKey As String
		Public Property ApiSecret As String
		Public Property AccessToken As String
		''' <summary>
		''' Unix time in seconds, copied from the sign-in or authenticate response.
		''' </summary>
		Public Property AccessTokenExpiresUnix As Long?

		''' <summary>
		''' Without an injected client, this creates one with a 100-second timeout and marks it as
		''' owned so Dispose releases it. An injected client is left for its owner to dispose.
		''' </summary>
		Public Sub New(Optional httpClient As HttpClient = Nothing)
			If httpClient Is Nothing Then
				_Http = New HttpClient() With {.Timeout = TimeSpan.FromSeconds(100)}
				_DisposeHttp = True
			Else
				_Http = httpClient
				_DisposeHttp = False
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			If _DisposeHttp Then _Http.Dispose()
		End Sub

		''' <summary>
		''' Turns a genre name into the path form the genre endpoint takes. '&amp;' becomes '_and_'
		''' first, then spaces become underscores, so 'Drum &amp; Bass' becomes 'Drum__and__Bass'.
		''' </summary>
		Private Function FormatGenreForUrl(genre As String) As String
			Return genre.Replace("&", "_and_").Replace(" ", "_")
		End Function

		' ------------ helpers ----------------
		Private Sub ApplyBearer(req As HttpRequestMessage)
			EnsureHaveBearerBits()
			' The bearer value is Base64 of the UTF-8 text 'userId:token', not the raw token. For
			' example, UserId 42 with token 'abc' encodes the text '42:abc'. EnsureHaveBearerBits
			' above guarantees that UserId has a value.
			Dim headerValue = Convert.ToBase64String(Encoding.UTF8.GetBytes($"{UserId.Value}:{AccessToken}"))
			req.Headers.Authorization = New AuthenticationHeaderValue("Bearer", headerValue)
		End Sub

		''' <summary>
		''' Guards AuthenticateAsync and EnsureValidBearerAsync, because a token refresh needs a
		''' positive user id plus the key and secret from sign-in.
		''' </summary>
		Private Sub EnsureHaveUserAndApiCreds()
			If Not UserId.HasValue OrElse UserId.Value <= 0 Then
				Throw New InvalidOperationException("UserId not set (call SignInAsync)")
			End If
			If String.IsNullOrWhiteSpace(ApiKey) OrElse String.IsNullOrWhiteSpace(ApiSecret) Then
				Throw New InvalidOperationException("ApiKey/ApiSecret not set (call SignInAsync)")
			End If
		End Sub

		''' <summary>
		''' Runs right before a bearer header is built and again after any refresh. A missing or
		''' blank token therefore fails with InvalidOperationException instead of sending an
		''' unusable header.
		''' </summary>
		Private Sub EnsureHaveBearerBits()
			If Not UserId.HasValue OrElse UserId.Value <= 0 Then
				Throw New InvalidOperationException(My.Resources.DatabaseResources.UseridNotSetText)
			End If
			If String.IsNullOrWhiteSpace(AccessToken) Then
				Throw New InvalidOperationException("AccessToken not set (call AuthenticateAsync)")
			End If
		End Sub

		Public Function GetTrackPreviewUrl(track As TrackListing) As String
			' Returns Nothing instead of throwing when the track or either of its ids is missing;
			' otherwise it delegates to the title-id overload.
			If track Is Nothing OrElse Not track.TrackId.HasValue OrElse Not track.TitleId.HasValue Then Return Nothing
			Return GetTrackPreviewUrl(track.TitleId.Value)
		End Function

		Public Function GetTrackPreviewUrl(titleId As Integer) As String
			' Builds the preview link from the user id and title id without any token. With no
			' UserId, the user part is left empty rather than throwing.
			Return String.Format("https://stinger.promoonly.com/pi/pool_preview_myriad.php?req={0}_{1}_2", If(UserId.HasValue, CStr(UserId.Value), ""), titleId)
		End Function

		' ------------ Auth & user -------------

		Public Async Function SignInAsync(email As String, password As String, Optional ct As Threading.CancellationToken = Nothing) As Task(Of SignInResponse)
			' A blank email or password fails before any network call is made.
			If String.IsNullOrWhiteSpace(email) Then
				Throw New ArgumentException(My.Resources.DatabaseResources.EmailRequiredText, NameOf(email))
			End If
			If String.IsNullOrWhiteSpace(password) Then
				Throw New ArgumentException(My.Resources.DatabaseResources.PasswordRequiredText, NameOf(password))
			End If

			Dim url = $"{ApiBase}/user/authenticate/signin"

			Dim form As New Dictionary(Of String, String) From {
				{"email", email},
				{"password", password}
			}
			' Credentials go in a form-encoded POST body with no Authorization header, so this is
			' the one call that needs no earlier client state.
			Using content = New FormUrlEncodedContent(form)

				Using req = New HttpRequestMessage(HttpMethod.Post, url)
					req.Content = content
					Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
						Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
						If Not resp.IsSuccessStatusCode Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.SigninFailedText, Nothing)
						End If
						' A JSON body of 'null' deserializes to Nothing and is reported as
						' invalid. Missing fields just keep their defaults; for example, UserId 0
						' later fails EnsureHaveUserAndApiCreds.
						Dim signin = JsonConvert.DeserializeObject(Of SignInResponse)(body)
						If signin Is Nothing Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidSigninJsonText, Nothing)
						End If
						' Populate client state
						Me.UserId = signin.UserId
						Me.ApiKey = signin.ApiKey
						Me.ApiSecret = signin.ApiSecret
						Me.AccessToken = signin.Token
						Me.AccessTokenExpiresUnix = signin.Expiration
						Return signin
					End Using
				End Using
			End Using
		End Function

		Public Async Function AuthenticateAsync(Optional ct As Threading.CancellationToken = Nothing) As Task(Of TokenResponse)
			' Refreshes only the token and its expiry. UserId, ApiKey and ApiSecret must already
			' be set, and they are left unchanged.
			EnsureHaveUserAndApiCreds()

			Dim url = $"{ApiBase}/user/authenticate"
			Dim form As New Dictionary(Of String, String) From {
				{"userid", Me.UserId.Value.ToString()}
			}
			Using content = New FormUrlEncodedContent(form)

				Using req = New HttpRequestMessage(HttpMethod.Post, url)
					req.Content = content

					' Basic auth: ApiKey:ApiSecret
					Dim basic = Convert.ToBase64String(Encoding.UTF8.GetBytes($"{Me.ApiKey}:{Me.ApiSecret}"))
					' Unlike the data calls, this request authenticates with Basic auth built from
					' the key and secret, while the user id travels in the form body.
					req.Headers.Authorization = New AuthenticationHeaderValue("Basic", basic)

					Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
						Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
						If Not resp.IsSuccessStatusCode Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.AuthenticateFailedText, Nothing)
						End If
						Dim tok = JsonConvert.DeserializeObject(Of TokenResponse)(body)
						If tok Is Nothing Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidAuthenticateJsonText, Nothing)
						End If
						Me.AccessToken = tok.Token
						Me.AccessTokenExpiresUnix = tok.Expires
						Return tok
					End Using
				End Using
			End Using
		End Function

		Public Async Function GetReleasesByDatePagedAsync(page As Integer, Optional startDate As Date? = Nothing, Optional count As Integer? = Nothing, Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of ReleaseDay))
			' Pages start at 1; zero or a negative page is rejected before any token check.
			If page <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(page), My.Resources.DatabaseResources.PageMustBeGreaterThanEqualTo1Text)
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			' We always send page; send date + optional count only if date is present.
			Dim url As New StringBuilder($"{ApiBase}/releases/date/{page}")
			' Path segments are positional, so count is sent only after a date. Page 2 with a date
			' and count 50 requests /releases/date/2/<date>/50, while a count without a date is
			' dropped and only /releases/date/2 is requested.
			If startDate.HasValue Then
				url.Append("/").Append(startDate.Value.ToString("yyyy-MM-dd"))
				If count.HasValue Then
					url.Append("/").Append(count.Value)
				End If
			End If

			Using req = New HttpRequestMessage(HttpMethod.Get, url.ToString())
				ApplyBearer(req)

				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)

					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.GetReleasesFailedText, Nothing)
					End If

					' VB compares Nothing as "", so this skips a null or empty body. Only the
					' &amp; entity is decoded, and that happens on the raw JSON before parsing.
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					' Raw JSON is an array of ReleaseDay
					Dim result = JsonConvert.DeserializeObject(Of List(Of ReleaseDay))(body)
					' When deserialization gives Nothing, an empty list is returned so callers can
					' iterate without a null check.
					Return If(result, New List(Of ReleaseDay)())
				End Using
			End Using
		End Function

		''' <summary>
		''' Fetches only the first page with no date filter, then flattens the releases of every
		''' returned day into one list.
		''' </summary>
		Public Async Function GetLatestReleasesAsync(Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of ReleaseSummary))
			Dim relDays = Await GetReleasesByDatePagedAsync(1, Nothing, Nothing, ct).ConfigureAwait(False)
			Dim allReleases As New List(Of ReleaseSummary)

			For Each relDay In relDays
				If relDay.Releases IsNot Nothing Then
					For Each release In relDay.Releases
						' Each release takes its date from the enclosing day rather than from its
						' own field. A day whose date string is not yyyy-MM-dd gives the default
						' Date value. The release objects themselves are modified, not copied.
						release.ReleaseDate = relDay.DateValue.GetValueOrDefault
						allReleases.Add(release)
					Next
				End If
			Next
			Return allReleases
		End Function

		Public Async Function GetReleaseDetailsAsync(releaseId As Integer, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ReleaseDetails)
			' Ids must be positive; zero or a negative id throws without contacting the server.
			If releaseId <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(releaseId))
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/release/{releaseId}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)

					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.ViewReleaseFailedText, Nothing)
					End If
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					' A 'null' body is treated as invalid here, unlike the list endpoints, which
					' fall back to an empty list.
					Dim detail = JsonConvert.DeserializeObject(Of ReleaseDetails)(body)
					If detail Is Nothing Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidViewreleaseJsonText, Nothing)
					End If
					Return detail
				End Using
			End Using
		End Function

		''' <summary>
		''' Follows the same paging rule as the releases call, with an extra format segment between
		''' the date and the count.
		''' </summary>
		Public Async Function GetGenresByDatePagedAsync(page As Integer, Optional startDate As Date? = Nothing, Optional formatId As Integer? = Nothing, Optional count As Integer? = Nothing, Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of GenreDay))
			If page <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(page), My.Resources.DatabaseResources.PageMustBeGreaterThanEqualTo1Text)
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			' Base: /genres/date/{page}
			Dim url As New StringBuilder($"{ApiBase}/genres/date/{page}")

			' Then optionally /{date}/{formatId}/{count}
			If startDate.HasValue Then
				url.Append("/").Append(startDate.Value.ToString("yyyy-MM-dd"))
				' Each segment requires the one before it. A count given without formatId, or a
				' formatId given without a date, is silently left out of the URL.
				If formatId.HasValue Then
					url.Append("/").Append(formatId.Value.ToString())
					If count.HasValue Then  ' count only allowed if formatId is present
						url.Append("/").Append(count.Value.ToString())
					End If
				End If
			End If

			Using req = New HttpRequestMessage(HttpMethod.Get, url.ToString())
				ApplyBearer(req)

				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)

					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.GetGenresFailedText, Nothing)
					End If
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If

					Dim result = JsonConvert.DeserializeObject(Of List(Of GenreDay))(body)
					Return If(result, New List(Of GenreDay)())
				End Using
			End Using
		End Function

		' Flattened client helper
		Public Async Function GetGenresAsync(Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of GenreSummary))
			' Reads the first page only, with no date or format filter. No de-duplication is done,
			' so a genre listed on several days appears several times.
			Dim genreDays = Await GetGenresByDatePagedAsync(1, Nothing, Nothing, Nothing, ct).ConfigureAwait(False)
			Dim allGenres As New List(Of GenreSummary)
			For Each genreday In genreDays
				If genreday.Genres IsNot Nothing Then
					For Each genrelisting In genreday.Genres
						allGenres.Add(genrelisting)
					Next
				End If
			Next
			Return allGenres
		End Function

		Public Async Function GetLatestTracksByDatePagedAsync(startDate As Date?, page As Integer?, Optional count As Integer? = Nothing, Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of TrackDay))
			' Unlike the other paged calls, page is nullable here. Nothing means page 1, while a
			' supplied value of 0 or less still throws.
			If page.HasValue AndAlso page.Value <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(page), My.Resources.DatabaseResources.PageMustBeGreaterThanEqualTo1Text)
			End If
			If Not page.HasValue Then
				page = 1
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			' Base: /tracks/date/{page}
			Dim url As New StringBuilder($"{ApiBase}/tracks/date/{page}")

			' Optional: /{date}[/{count}]
			If startDate.HasValue Then
				url.Append("/").Append(startDate.Value.ToString("yyyy-MM-dd"))
				If count.HasValue Then    ' count only allowed if date present
					url.Append("/").Append(count.Value.ToString())
				End If
			End If

			Using req = New HttpRequestMessage(HttpMethod.Get, url.ToString())
				ApplyBearer(req)

				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)

					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.GetTracksFailedText, Nothing)
					End If

					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					Dim result = JsonConvert.DeserializeObject(Of List(Of TrackDay))(body)
					Return If(result, New List(Of TrackDay)()) ' Return an empty list if deserialization results in Nothing
				End Using
			End Using
		End Function

		Public Async Function GetLatestTracksAsync(Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of TrackListing))
			' Reads page 1 with no date; the per-day grouping and its date are dropped from the
			' result.
			Dim trackDays = Await GetLatestTracksByDatePagedAsync(Nothing, 1, Nothing, ct).ConfigureAwait(False)
			Dim allTracks As New List(Of TrackListing)
			For Each trackDate In trackDays
				If trackDate.Tracks IsNot Nothing Then
					For Each trackListing In trackDate.Tracks
						allTracks.Add(trackListing)
					Next
				End If
			Next
			Return allTracks
		End Function

		Public Async Function GetTracksByGenreForDateAsync(genre As String, dateValue As DateTime, Optional ct As Threading.CancellationToken = Nothing) As Task(Of ViewDateGenreResponse)
			If String.IsNullOrWhiteSpace(genre) Then Throw New ArgumentException(My.Resources.GeneralResources.GenreRequiredText, NameOf(genre))

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim safeGenre = FormatGenreForUrl(genre)
			' Invariant culture keeps the yyyy-MM-dd segment free of culture-specific calendars
			' and digits.
			Dim dateString = dateValue.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
			' The underscored genre is then percent-escaped, so characters other than '&' and
			' space, such as '/', are encoded rather than splitting the path.
			Dim url = $"{ApiBase}/genres/{Uri.EscapeDataString(safeGenre)}/{Uri.EscapeDataString(dateString)}"

			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.ViewDateGenreFailedText, Nothing)
					End If
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					' A body starting with '[' after any leading whitespace is a bare track array,
					' and it is wrapped with the requested date. Anything else is parsed as the
					' object form.
					If If(body, String.Empty).TrimStart().StartsWith("[") Then
						' PromoOnly sometimes now returns a JSON array of tracks
						Dim tracks = JsonConvert.DeserializeObject(Of List(Of TrackListing))(body)
						Return New ViewDateGenreResponse With {
							.DateString = dateString,
							.Tracks = If(tracks, New List(Of TrackListing)())
						}
					Else
						If body > "" Then
							body = body.Replace("&amp;", "&")
						End If
						' Original object shape
						Dim result = JsonConvert.DeserializeObject(Of ViewDateGenreResponse)(body)
						If result Is Nothing Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidViewdategenreJsonText, Nothing)
						End If
						' The object form is normalised so callers always get a date string and a
						' non-null track list, the same as in the array branch.
						If String.IsNullOrWhiteSpace(result.DateString) Then result.DateString = dateString
						If result.Tracks Is Nothing Then result.Tracks = New List(Of TrackListing)()
						Return result
					End If
				End Using
			End Using
		End Function

		Public Async Function GetTrackDetailsAsync(trackId As Integer, Optional ct As Threading.CancellationToken = Nothing) As Task(Of SearchResultsItem)
			If trackId <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(trackId))
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/track/{trackId}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)

					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.GetTrackDetailsFailedText, Nothing)
					End If
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					' The single-track endpoint is read into the same item type that search
					' results use.
					Dim detail = JsonConvert.DeserializeObject(Of SearchResultsItem)(body)
					If detail Is Nothing Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidGettrackdetailsJsonText, Nothing)
					End If
					Return detail
				End Using
			End Using
		End Function

		''' <summary>
		''' Lists the account's file formats with their download counts; a 'null' body gives an
		''' empty list.
		''' </summary>
		Public Async Function GetFileFormatsAsync(Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of FileFormatInfo))
			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/user/file_formats"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.GetFileFormatsFailedText, Nothing)
					End If
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					Dim formats = JsonConvert.DeserializeObject(Of List(Of FileFormatInfo))(body)
					Return If(formats, New List(Of FileFormatInfo)()) ' Return an empty list if deserialization results in Nothing
				End Using
			End Using
		End Function

		''' <summary>
		''' Returns the hosts that can serve this track's file, and DownloadTrackAsync tries them in
		''' the order returned. This call does no &amp;amp; decoding.
		''' </summary>
		Public Async Function GetDownloadServersAsync(trackId As Integer, Optional ct As Threading.CancellationToken = Nothing) As Task(Of List(Of DownloadServer))
			If trackId <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(trackId))
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/download/server/{trackId}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.ServerLookupFailedText, Nothing)
					End If
					Dim servers = JsonConvert.DeserializeObject(Of List(Of DownloadServer))(body)
					Return If(servers, New List(Of DownloadServer)()) ' Return an empty list if deserialization results in Nothing
				End Using
			End Using
		End Function

		''' <summary>
		''' Asks the server to prepare a download. The returned DlToken, title, artist and type set
		''' the download URL and the local file name in DownloadTrackAsync.
		''' </summary>
		Public Async Function QueueDownloadAsync(trackId As Integer, Optional ct As Threading.CancellationToken = Nothing) As Task(Of QueueDownloadResponse)
			If trackId <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(trackId))
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/downloads/queue/{trackId}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.QueueDownloadFailedText, Nothing)
					End If
					Dim queueResponse = JsonConvert.DeserializeObject(Of QueueDownloadResponse)(body)
					If queueResponse Is Nothing Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidQueuedownloadJsonText, Nothing)
					End If
					Return queueResponse
				End Using
			End Using
		End Function

		Public Async Function DownloadTrackAsync(
	trackId As Integer,
	destinationPath As String,
	progress As IProgress(Of DownloadProgress),
	bufferSize As Integer?,
	ct As Threading.CancellationToken
) As Task(Of DownloadResult)

			' --- Validation ---
			If trackId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(trackId))
			If String.IsNullOrWhiteSpace(destinationPath) Then Throw New ArgumentException(My.Resources.DatabaseResources.DestinationpathRequiredText, NameOf(destinationPath))
			' The default buffer is 81920 bytes, and anything under 4096 is rejected. The same
			' size is used for the read buffer and for the file stream's internal buffer.
			If Not bufferSize.HasValue Then bufferSize = 81920 ' 80 KB
			If bufferSize.Value < 4096 Then Throw New ArgumentOutOfRangeException(NameOf(bufferSize), My.Resources.DatabaseResources.BuffersizeShouldBeGreaterThanEqualTo4096Text)

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			' Servers are fetched before the download is queued, so a failed server lookup throws
			' before any queue request is made. The token check then runs before the server-count
			' check.
			Dim servers = Await GetDownloadServersAsync(trackId, ct).ConfigureAwait(False)
			Dim queued = Await QueueDownloadAsync(trackId, ct).ConfigureAwait(False)
			' A queue response without a token puts the server's Result text into the error
			' message; the 500 status here is set locally, not received.
			If String.IsNullOrWhiteSpace(queued.DlToken) Then
				Throw New PromoOnlyApiException(HttpStatusCode.InternalServerError, Nothing, String.Format(My.Resources.DatabaseResources.QueuedownloadReturnedText, queued.Result), Nothing)
			End If
			If servers.Count = 0 Then
				Throw New PromoOnlyApiException(HttpStatusCode.InternalServerError, Nothing, My.Resources.DatabaseResources.NoDownloadServersReturnedForThisTrackText, Nothing)
			End If

			' CreateDirectory does nothing if the folder already exists. The file name is
			' title-artist.type, with title and artist each passed through SanitiseFilename.
			' FileMode.Create below overwrites any file with that name, including a partial file
			' from an earlier host.
			Directory.CreateDirectory(destinationPath)
			Dim cleanFilename As String = $"{SanitiseFilename(queued.Title, "")}-{SanitiseFilename(queued.Artist, "")}.{queued.FileType}"
			Dim destFile As String = IO.Path.Combine(destinationPath, cleanFilename)

			' Holds the most recent host failure so that, if every host fails, the final exception
			' can wrap it.
			Dim lastEx As Exception = Nothing

			For Each server In servers
				' Every host receives the same queued token, and the bearer header is sent to
				' these hosts as well.
				Dim url As String = $"https://{server.Host}/pool/v5/download/{queued.DlToken}"
				' Any exception in this block, whether an HTTP failure, an I/O error or a
				' cancellation, is caught below, and the loop moves on to the next host.
				Try
					Using getReq = New HttpRequestMessage(HttpMethod.Get, url)
						ApplyBearer(getReq)

						' ResponseHeadersRead returns as soon as the headers arrive, so the body
						' is streamed in chunks instead of being buffered whole in memory.
						Using resp = Await _Http.SendAsync(getReq, HttpCompletionOption.ResponseHeadersRead, ct).ConfigureAwait(False)
							If Not resp.IsSuccessStatusCode Then
								Dim body As String = Nothing
								' Reading the error body is best-effort; if it fails, the
								' exception is thrown with a null body.
								Try
									body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
								Catch
								End Try
								Throw New PromoOnlyApiException(resp.StatusCode, body, String.Format(My.Resources.DatabaseResources.DownloadFailedFromText, server.Host), Nothing)
							End If

							' Total stays Nothing when the server sends no Content-Length, and
							' progress reports then carry only the running byte count.
							Dim total As Long? = Nothing
							If resp.Content.Headers.ContentLength.HasValue Then
								total = resp.Content.Headers.ContentLength.Value
							End If

							' Early progress report
							If progress IsNot Nothing Then
								progress.Report(New DownloadProgress(trackId, server.Host, 0, total, False))
							End If

							' Stream to disk
							Using httpStream = Await resp.Content.ReadAsStreamAsync().ConfigureAwait(False),
												fileStream As New FileStream(
													destFile,
													FileMode.Create,
													FileAccess.Write,
													FileShare.None,
													bufferSize.Value,
													True)

								' VB array bounds are inclusive, so this allocates exactly
								' bufferSize bytes.
								Dim buffer(bufferSize.Value - 1) As Byte
								Dim bytesWritten As Long = 0
								Dim readCount As Integer

								Do
									readCount = Await httpStream.ReadAsync(buffer, 0, buffer.Length, ct).ConfigureAwait(False)
									' A read that returns zero marks the end of the response
									' stream.
									If readCount <= 0 Then Exit Do

									' Important: await the write
									Await fileStream.WriteAsync(buffer, 0, readCount, ct).ConfigureAwait(False)

									bytesWritten += readCount

									If progress IsNot Nothing Then
										' A new DownloadProgress is created for each report, so a
										' receiver that handles reports later, on another thread,
										' sees each value unchanged.
										progress.Report(New DownloadProgress(trackId, server.Host, bytesWritten, total, False))
									End If
								Loop
							End Using

							' Final “complete” tick (use the actual file size to be safe)
							Dim finalBytes As Long = 0
							Try
								' The size is read after the file stream is closed, so it reflects
								' what reached disk. If reading it fails, finalBytes stays 0 and
								' no success notice is sent.
								finalBytes = New IO.FileInfo(destFile).Length
							Catch
							End Try
							If progress IsNot Nothing Then
								progress.Report(New DownloadProgress(trackId, server.Host, finalBytes, total, True))
							End If

							' The success notice is sent only for a non-empty file and names the
							' host id and token used. Its response status is not checked, so a
							' rejected notice does not stop the result from being returned.
							If finalBytes > 0 Then
								Using notify = New HttpRequestMessage(HttpMethod.Post, $"{ApiBase}/download/success")
									ApplyBearer(notify)
									Dim form As New Dictionary(Of String, String) From {
						{"trackid", trackId.ToString()},
						{"serverid", server.Id.ToString()},
						{"dl_token", queued.DlToken}
					}
									Using content = New FormUrlEncodedContent(form)
										notify.Content = content
										Using notifyResp = Await _Http.SendAsync(notify, ct).ConfigureAwait(False)
											Dim notifyBody = Await notifyResp.Content.ReadAsStringAsync().ConfigureAwait(False)
										End Using
									End Using
								End Using
							End If

							' Returning here ends the loop at the first host that succeeds, and
							' later hosts are not tried.
							Return New DownloadResult With {
							  .TrackId = trackId,
							  .DestinationFilename = destFile,
							  .ServerHostUsed = server,
							  .QueuedInfo = queued
							}
						End Using
					End Using

				Catch ex As Exception
					lastEx = ex
				End Try
			Next

			' Reached only after every host threw, since an empty server list failed earlier. The
			' 502 status is set locally, and the last error is kept as the inner exception.
			Throw New PromoOnlyApiException(HttpStatusCode.BadGateway, Nothing, String.Format(My.Resources.DatabaseResources.AllDownloadServersFailedLastErrorColonText, lastEx?.Message), lastEx)
		End Function

		''' <summary>
		''' Sends one track id in the trackid_list form field with a fixed reason text; a 'null'
		''' body is reported as invalid.
		''' </summary>
		Public Async Function ReDownloadTrackRequest(trackId As Integer, ct As Threading.CancellationToken) As Task(Of ReDownloadTrackResponse)
			If trackId <= 0 Then
				Throw New ArgumentOutOfRangeException(NameOf(trackId))
			End If

			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/download/redownload_request"
			Using req = New HttpRequestMessage(HttpMethod.Post, url)
				ApplyBearer(req)
				Dim form As New Dictionary(Of String, String) From {
					{"trackid_list", trackId.ToString()},
					{"reason", "Requested by user"}
				}
				Using content = New FormUrlEncodedContent(form)
					req.Content = content
					Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
						Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
						If Not resp.IsSuccessStatusCode Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.RedownloadRequestFailedText, Nothing)
						End If
						Dim redownload = JsonConvert.DeserializeObject(Of ReDownloadTrackResponse)(body)
						If redownload Is Nothing Then
							Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.InvalidAuthenticateJsonText, Nothing)
						End If
						Return redownload
					End Using
				End Using
			End Using
		End Function

		' ------------ Search -------------

		Public Async Function QuickSearchAsync(query As String, Optional ct As Threading.CancellationToken = Nothing) As Task(Of QuickSearchResponse)
			If String.IsNullOrWhiteSpace(query) Then Throw New ArgumentException("query is required", NameOf(query))
			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			' The whole query becomes one escaped path segment, so spaces and slashes in it cannot
			' split the path.
			Dim url = $"{ApiBase}/qsearch/{Uri.EscapeDataString(query)}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.SearchTracksFailedText, Nothing)
					End If
					' Quick search decodes &amp; in the whole body, while SearchTracksAsync
					' instead HTML-decodes only each Genre after parsing.
					If body > "" Then
						body = body.Replace("&amp;", "&")
					End If
					Dim qRes = JsonConvert.DeserializeObject(Of QuickSearchResponse)(body)
					' A 'null' body gives an empty response object whose Results list is Nothing.
					Return If(qRes, New QuickSearchResponse())
				End Using
			End Using
		End Function

		Public Async Function SearchTracksAsync(query As String, Optional ct As Threading.CancellationToken = Nothing) As Task(Of SearchResponse)
			If String.IsNullOrWhiteSpace(query) Then Throw New ArgumentException(My.Resources.DatabaseResources.QueryRequiredText, NameOf(query))
			Await EnsureValidBearerAsync(ct).ConfigureAwait(False)

			Dim url = $"{ApiBase}/search/{Uri.EscapeDataString(query)}"
			Using req = New HttpRequestMessage(HttpMethod.Get, url)
				ApplyBearer(req)
				Using resp = Await _Http.SendAsync(req, ct).ConfigureAwait(False)
					Dim body = Await resp.Content.ReadAsStringAsync().ConfigureAwait(False)
					If Not resp.IsSuccessStatusCode Then
						Throw New PromoOnlyApiException(resp.StatusCode, body, My.Resources.DatabaseResources.SearchTracksFailedText, Nothing)
					End If
					Dim sRes = JsonConvert.DeserializeObject(Of SearchResponse)(body)
					If sRes IsNot Nothing Then
						' Each result's Genre is HTML-decoded after parsing, so entities other
						' than &amp; are also turned back into characters.
						For Each track In sRes.SearchResults
							track.Genre = HttpUtility.HtmlDecode(track.Genre)
						Next
					End If
					' When parsing gives Nothing, a fresh SearchResponse is returned with
					' SearchResults left as Nothing.
					Return If(sRes, New SearchResponse())
				End Using
			End Using
		End Function

		''' <summary>
		''' Runs at the start of each data call. It needs the sign-in credentials, refreshes the
		''' token when it is blank or within 15 seconds of expiry, and re-checks the bearer parts
		''' afterwards.
		''' </summary>
		Private Async Function EnsureValidBearerAsync(ct As Threading.CancellationToken) As Task
			EnsureHaveUserAndApiCreds()

			' For example, with an expiry of 1000, a clock of 985 gives 985 >= 985 and triggers a
			' refresh, while 984 keeps the current token. With no expiry set, a non-blank token is
			' never refreshed here.
			Dim needToken = String.IsNullOrWhiteSpace(AccessToken) OrElse
											(AccessTokenExpiresUnix.HasValue AndAlso
											 DateTimeOffset.UtcNow.ToUnixTimeSeconds() >= AccessTokenExpiresUnix.Value - 15)

			If needToken Then
				Await AuthenticateAsync(ct).ConfigureAwait(False)
			End If

			EnsureHaveBearerBits()
		End Function

	End Class
End Namespace
