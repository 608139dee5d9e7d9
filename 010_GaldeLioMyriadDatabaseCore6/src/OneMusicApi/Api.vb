' Looks up tracks, releases and artists on a remote music-metadata web service. Each lookup
' rejects blank search terms, then builds form fields including the user key and a minimum
' certainty, and POSTs them to a fixed base URL. It then reads the body and deserializes the JSON
' with Newtonsoft.Json on a worker thread into lists of TrackResult, ReleaseResult or Artist.
' Request and parse failures, including cancellation, end in a Nothing return rather than an
' exception, so callers must test for Nothing. The release and artist lookups share one lazily
' created Shared HttpClient, while the track lookup obtains its own client from HttpController.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Net
Imports System.Net.Http


Namespace OneMusicApi
''' <summary>
''' Encapsulates calls to OneMusic API
''' </summary>
Friend Class Api

  Private Const APIKEY As String = "YOUR_ONEMUSICAPI_KEY"
  Private Const LATESTBASEURL As String = "http://api.onemusicapi.com/20220401/"
  ''' <summary>
  ''' Substituted whenever a caller passes a minimumCertainty of exactly 0, so 0 means use the
  ''' default rather than accept anything.
  ''' </summary>
  Private Const DEFAULTMINCERTAINTY As Double = 0.7
  ''' <summary>
  ''' Created on first use by GetReleasesAsync or GetArtistsAsync and never reset, so later calls
  ''' reuse the same client and its connections; GetTracksAsync only declares a local of the same
  ''' name.
  ''' </summary>
  Private Shared _SharedHttpClient As Net.Http.HttpClient
  '' <summary>
  '' Appends the APIKEY to a URL for fetching images
  '' </summary>
  Friend Shared Function GetImageRequestUrl(ByVal url As String) As String
    ' Expects url to carry no query string yet, since the key is joined after a literal question
    ' mark.
    Return url & String.Format("?user_key={0}", APIKEY)
  End Function

  '' <summary>
  '' Appends the APIKEY to a URI for fetching images
  '' </summary>
  Friend Shared Function GetImageRequestUri(ByVal url As String) As Uri
    ' Same concatenation as GetImageRequestUrl, but wrapping it in a Uri makes a malformed url
    ' fail here with UriFormatException instead of at request time.
    Return New Uri(url & String.Format("?user_key={0}", APIKEY))
  End Function

  '' <summary>
  '' Looks up track(s) matching the supplied item details from OneMusicAPI.
  '' </summary>
  '' <param name="itemTitle">Record to find</param>
  '' <param name="artistName">Artist of record</param>
  '' <returns>list of Tracks or null.  Null is returned in the case of communication or parsing errors</returns>
  Public Shared Async Function GetTracksAsync(ByVal itemTitle As String, ByVal artistName As String, ByVal includeImages As Boolean, ByVal minimumCertainty As Double,
                                   ByVal ct As Threading.CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of TrackResult))

    ' Enter and Exit calls are paired on every return path, each ExitMethod2 carrying the reason
    ' for leaving.
    EnterMethod2(DebugMode.Full, "", "GetTracksAsync")
    Dim results As List(Of TrackResult)
    ' A blank or whitespace-only title or artist returns Nothing before any network call, the same
    ' result a failed request gives.
    If String.IsNullOrWhiteSpace(itemTitle) Then
      ExitMethod2(DebugMode.Full, "no itemTitle supplied", "GetTracksAsync")
      Return Nothing
    End If
    If String.IsNullOrWhiteSpace(artistName) Then
      ExitMethod2(DebugMode.Full, "no artist supplied", "GetTracksAsync")
      Return Nothing
    End If
    Dim targetUrl As String = LATESTBASEURL & "track"
    Dim json As String = ""
    Try

      Dim pairs As New List(Of KeyValuePair(Of String, String))
      pairs.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
      pairs.Add(New KeyValuePair(Of String, String)("title", itemTitle))
      pairs.Add(New KeyValuePair(Of String, String)("artist", artistName))
      ' Exact comparison with 0: a caller passing 0 sends 0.7, while any other value such as 0.5
      ' is sent unchanged.
      If minimumCertainty.Equals(0) Then minimumCertainty = DEFAULTMINCERTAINTY
      ' InvariantCulture keeps the decimal point, so 0.7 goes out as 0.7 even where the current
      ' culture would format it as 0,7.
      pairs.Add(New KeyValuePair(Of String, String)("minCertainty", minimumCertainty.ToString(Globalization.CultureInfo.InvariantCulture)))
      ' Only the single best match is asked for, so the parsed list is expected to hold at most
      ' one track.
      pairs.Add(New KeyValuePair(Of String, String)("maxResultCount", "1"))
      If includeImages = True Then
        Dim inc As String = "images"
        pairs.Add(New KeyValuePair(Of String, String)("inc", inc))
      End If
      ' The client comes from HttpController with a 20-second TimeSpan, and its buffer limit is
      ' raised to 1,000,000 bytes only when it is lower, never reduced.
      Dim _SharedHttpClient As Net.Http.HttpClient = HttpController.GetCustomHttpClient(TimeSpan.FromSeconds(20))
      If _SharedHttpClient.MaxResponseContentBufferSize < 1000000 Then
        _SharedHttpClient.MaxResponseContentBufferSize = 1000000
      End If
      ' FormUrlEncodedContent percent-encodes each pair into the POST body, so titles with spaces
      ' or ampersands need no escaping here.
      Dim request As New Net.Http.FormUrlEncodedContent(pairs)
      Using response As Net.Http.HttpResponseMessage = Await _SharedHttpClient.PostAsync(targetUrl, request, ct)
        ' A non-success status throws HttpRequestException here, which the matching handler below
        ' turns into a Nothing return without calling ReportError.
        response.EnsureSuccessStatusCode()
        json = Await response.Content.ReadAsStringAsync()
      End Using 'response

    Catch oce As OperationCanceledException
      ' Cancellation through ct lands here, as do HttpClient timeouts, which raise
      ' TaskCanceledException, a subclass; neither is reported as an error.
      ExitMethod2(DebugMode.Full, "Cancel requested in GetTracksAsync", "GetTracksAsync")
      Return Nothing
    Catch ex As Net.Http.HttpRequestException
      ExitMethod2(DebugMode.Full, "Cancel requested in GetReleaseAsync", "GetTracksAsync")
      Return Nothing
    Catch ex2 As Net.WebException
      ExitMethod2(DebugMode.Full, "Web layer error, most likely cancelled", "GetTracksAsync")
      Return Nothing
    Catch ex As Exception
      ' Only exceptions not matched by the handlers above reach ReportError, with silentMode
      ' forwarded and the title and artist used in the message.
      ReportError(String.Format(My.Resources.InternetResources.ReadingInformationForValueByValueFromWebserverText, itemTitle, artistName), ex, silentMode)
      ExitMethod2(DebugMode.Full, "failed to request url", "GetTracksAsync")
      Return Nothing
    End Try
    Try
      ' The closure reads json, which holds the response body here because every failed request
      ' has already returned.
      results = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of TrackResult))(json))
      ' DeserializeObject gives Nothing for a JSON null body, which falls through to the final
      ' Nothing return; an empty JSON array returns an empty list here.
      If results IsNot Nothing Then
        ExitMethod2(DebugMode.Full, String.Format("Returning {0} items", results.Count), "GetTracksAsync")
        Return results
      End If
    Catch ex As Exception
      ReportError(String.Format(My.Resources.InternetResources.ParsingDownloadedInformationForValueByValueText, itemTitle, artistName), ex, silentMode)
      ExitMethod2(DebugMode.Full, "failed to parse json", "GetTracksAsync")
      Return Nothing
    End Try
    ' i'm pretty sure it fails parse before returning results.count zero item list, so why have this
    ExitMethod2(DebugMode.Full, "Returning no results", "GetTracksAsync")
    Return Nothing
  End Function

  '' <summary>
  '' Looks up releases matching the supplied details from OneMusicAPI.
  '' </summary>
  '' <param name="itemTitle">Record to find</param>
  '' <param name="artistName">Artist of record</param>
  '' <returns>list of Releases or null.  Null is returned in the case of communication or parsing errors</returns>
  '' <remarks>as well as the release object, releases include tracks which have image links</remarks>
  Public Shared Async Function GetReleasesAsync(ByVal itemTitle As String, ByVal artistName As String, ByVal includeImages As Boolean, ByVal minimumCertainty As Double,
                                         ByVal ct As Threading.CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of ReleaseResult))

    EnterMethod2(DebugMode.Full, "", "GetReleasesAsync")
    Dim results As List(Of ReleaseResult)
    If String.IsNullOrWhiteSpace(itemTitle) Then
      ExitMethod2(DebugMode.Full, "no itemTitle supplied", "GetReleasesAsync")
      Return Nothing
    End If
    If String.IsNullOrWhiteSpace(artistName) Then
      ExitMethod2(DebugMode.Full, "no artist supplied", "GetReleasesAsync")
      Return Nothing
    End If
    ' Makes up to two passes when images are wanted: the first asks for a minimum image score of
    ' 5, and if no returned release HasImages, the second asks for 4. Without images a single pass
    ' is made.
    Dim targetUrl As String = LATESTBASEURL & "release"
    Dim currentThumbSize As Integer = 1
    Do
      Dim json As String
      json = ""
      Try
        ' Creates the Shared client on first use with a 1,000,000-byte response buffer limit;
        ' later calls reuse it as it is.
        If _SharedHttpClient Is Nothing Then
          _SharedHttpClient = New Net.Http.HttpClient
          _SharedHttpClient.MaxResponseContentBufferSize = 1000000
        End If
        Dim pairs As New List(Of KeyValuePair(Of String, String))
        pairs.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
        pairs.Add(New KeyValuePair(Of String, String)("title", itemTitle))
        pairs.Add(New KeyValuePair(Of String, String)("artist", artistName))
        If minimumCertainty.Equals(0) Then minimumCertainty = DEFAULTMINCERTAINTY
        pairs.Add(New KeyValuePair(Of String, String)("minCertainty", minimumCertainty.ToString(Globalization.CultureInfo.InvariantCulture)))
        ' Up to ten candidate releases are requested, so the retry test below looks across all of
        ' them for images.
        pairs.Add(New KeyValuePair(Of String, String)("maxResultCount", "10"))
        Dim inc As String = "trackComposers,label,sourceUri,isrc,trackUris"
        If includeImages = True Then inc += ",images"
        pairs.Add(New KeyValuePair(Of String, String)("inc", inc))
        ' Worked example: pass 1 sends minImageScore 5 and pass 2 sends 4; the field is omitted
        ' when images are not wanted.
        If includeImages = True Then pairs.Add(New KeyValuePair(Of String, String)("minImageScore", If(currentThumbSize = 1, "5", "4")))
        Dim request As New Net.Http.FormUrlEncodedContent(pairs)
        Using response As Net.Http.HttpResponseMessage = Await _SharedHttpClient.PostAsync(targetUrl, request, ct)
          response.EnsureSuccessStatusCode()
          json = Await response.Content.ReadAsStringAsync()
        End Using 'response
      Catch oce As OperationCanceledException
        ExitMethod2(DebugMode.Full, "Cancel requested in GetReleaseAsync", "GetReleasesAsync")
        Return Nothing
      Catch ex As Net.Http.HttpRequestException
        ExitMethod2(DebugMode.Full, "Cancel requested in GetReleaseAsync", "GetReleasesAsync")
        Return Nothing
      Catch ex2 As Net.WebException
        ExitMethod2(DebugMode.Full, "Web layer error, most likely cancelled", "GetReleasesAsync")
        Return Nothing
      Catch ex As Exception
        ReportError(String.Format(My.Resources.InternetResources.ReadingInformationForValueByValueFromWebserverText, itemTitle, artistName), ex, silentMode)
        ExitMethod2(DebugMode.Full, "failed to request url", "GetReleasesAsync")
        Return Nothing
      End Try
      Try
        results = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ReleaseResult))(json))
        If results IsNot Nothing Then
          ' Retries only when images were asked for, this is pass 1, and no release has images. On
          ' pass 2 the list is returned even if it still has no images.
          If includeImages = True AndAlso currentThumbSize = 1 AndAlso (Not results.Any(Function(r) r.HasImages)) Then
            'repeat in larger size
          Else
            ExitMethod2(DebugMode.Full, String.Format("Returning {0} items", results.Count), "GetReleasesAsync")
            Return results
          End If
        End If
      Catch ex As Exception
        ReportError(String.Format(My.Resources.InternetResources.ParsingDownloadedInformationForValueByValueText, itemTitle, artistName), ex, silentMode)
        ExitMethod2(DebugMode.Full, "failed to parse json", "GetReleasesAsync")
        Return Nothing
      End Try
      ' Without images there is no second pass, so a Nothing parse on the only pass ends the loop
      ' and the method returns Nothing.
      If includeImages = False Then Exit Do
      ' Pass 2 reaches this only when parsing gave Nothing, since any list is returned there; the
      ' value then becomes 3 and the loop ends.
      currentThumbSize += 1
    Loop Until currentThumbSize > 2
    ' i'm pretty sure it fails parse before returning results.count zero item list, so why have this
    ExitMethod2(DebugMode.Full, "Returning no results", "GetReleasesAsync")
    Return Nothing
  End Function

  '' <summary>
  '' Looks up artist objects matching the supplied item details from OneMusicAPI.
  '' </summary>
  '' <param name="artistName">Artist to find</param>
  '' <param name="includeImages">if set to <c>true</c> [include images].</param>
  '' <param name="minimumCertainty">Optional relevance for the returned object, 0 to 1</param>
  '' <returns>list of Artists or null.  Null is returned in the case of communication or parsing errors</returns>
  Public Shared Async Function GetArtistsAsync(ByVal artistName As String, ByVal includeImages As Boolean, ByVal minimumCertainty As Double,
                                        ByVal ct As Threading.CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of Artist))

    EnterMethod2(DebugMode.Full, "", "GetArtistsAsync")
    Dim results As List(Of Artist)
    ' Only the artist name is checked, because it is the single search term this lookup sends.
    If String.IsNullOrWhiteSpace(artistName) Then
      ExitMethod2(DebugMode.Full, "no artist supplied", "GetArtistsAsync")
      Return Nothing
    End If
    Dim json As String = ""
    Try
      If _SharedHttpClient Is Nothing Then
        _SharedHttpClient = New Net.Http.HttpClient
        _SharedHttpClient.MaxResponseContentBufferSize = 1000000
      End If
      Dim targetUrl As String = LATESTBASEURL & "artist"
      Dim pairs As New List(Of KeyValuePair(Of String, String))
      pairs.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
      ' The search term goes in the called field, not artist as in the other two lookups.
      pairs.Add(New KeyValuePair(Of String, String)("called", artistName))
      If minimumCertainty.Equals(0) Then minimumCertainty = DEFAULTMINCERTAINTY
      pairs.Add(New KeyValuePair(Of String, String)("minCertainty", minimumCertainty.ToString(Globalization.CultureInfo.InvariantCulture)))
      ' Ten candidates are requested; images are the only extra field, and inc is omitted entirely
      ' when they are not wanted.
      pairs.Add(New KeyValuePair(Of String, String)("maxResultCount", "10"))
      If includeImages = True Then
        Dim inc As String = ""
        inc = "images"
        pairs.Add(New KeyValuePair(Of String, String)("inc", inc))
      End If
      Dim request As New Net.Http.FormUrlEncodedContent(pairs)
      Using response As Net.Http.HttpResponseMessage = Await _SharedHttpClient.PostAsync(targetUrl, request, ct)
        response.EnsureSuccessStatusCode()
        json = Await response.Content.ReadAsStringAsync()
      End Using 'response
    Catch oce As OperationCanceledException
      ExitMethod2(DebugMode.Full, "Cancel requested in GetArtistAsync", "GetArtistsAsync")
      Return Nothing
    Catch ex As Net.Http.HttpRequestException
      ExitMethod2(DebugMode.Full, "Cancel requested in GetReleaseAsync", "GetArtistsAsync")
      Return Nothing
    Catch ex2 As Net.WebException
      ExitMethod2(DebugMode.Full, "Web layer error, most likely cancelled", "GetArtistsAsync")
      Return Nothing
    Catch ex As Exception
      ReportError(String.Format(My.Resources.InternetResources.ReadingInformationForArtistValueFromWebserverText, artistName), ex, silentMode)
      ExitMethod2(DebugMode.Full, "failed to request url", "GetArtistsAsync")
      Return Nothing
    End Try
    Try
      ' Same null handling as the other lookups: a JSON null body falls through to the final
      ' Nothing return.
      results = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Artist))(json))
      If results IsNot Nothing Then
        ExitMethod2(DebugMode.Full, String.Format("Returning {0} items", results.Count), "GetArtistsAsync")
        Return results
      End If
    Catch ex As Exception
      ReportError(String.Format(My.Resources.InternetResources.ParsingDownloadedInformationForArtistValueText, artistName), ex, silentMode)
      ExitMethod2(DebugMode.Full, "failed to parse json", "GetArtistsAsync")
      Return Nothing
    End Try
    ' i'm pretty sure it fails parse before returning results.count zero item list, so why have this
    ExitMethod2(DebugMode.Full, "Returning no results", "GetArtistsAsync")
    Return Nothing
  End Function
End Class
End Namespace
