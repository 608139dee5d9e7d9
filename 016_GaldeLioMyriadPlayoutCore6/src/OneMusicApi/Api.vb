' Searches a remote music metadata web service for tracks, releases and artists, then turns each
' JSON reply into a list of model objects. Each of the three search functions follows the same
' path. It checks its inputs and creates the single HttpClient that all calls share, if it does
' not exist yet. It then posts form-encoded parameters, including the user key, with the caller's
' cancellation token, reads the body as a string and parses it on a worker thread with
' Newtonsoft.Json. Cancellation, HTTP errors, parse failures and empty results all come back as
' Nothing rather than as exceptions, so callers must test for Nothing.
Imports System.Net
Imports System.Net.Http
Imports System.Threading
Imports System.Globalization
Imports GaldeLio.MyriadPlayoutCore6.OneMusicApi.Utilities
Imports GaldeLio.MyriadPlayoutCore6.OneMusicApi.Models

Namespace OneMusicApi
Friend Class Api

    ''' <summary>
    ''' Sent as the user_key form field in every search, and appended as a query string by the two
    ''' image URL helpers.
    ''' </summary>
    Private Const APIKEY As String = "YOUR_ONEMUSICAPI_KEY"
    ''' <summary>
    ''' Endpoint names (track, release, artist) are appended straight onto this, so the trailing
    ''' slash is required.
    ''' </summary>
    Private Const BASEURL As String = "http://api.onemusicapi.com/20171116/"
    ''' <summary>
    ''' Used whenever a caller passes exactly 0 as minimumCertainty, so 0 means "use the default"
    ''' rather than "accept anything"; a 0 argument is sent as "0.7".
    ''' </summary>
    Private Const DEFAULTMINCERTAINTY As Double = 0.7

    ''' <summary>
    ''' Created by whichever search runs first and then reused by every later call for the life of
    ''' the process; it is never disposed here.
    ''' </summary>
    Private Shared _SharedHttpClient As HttpClient


    ''' <summary>
    ''' Adds the key with a leading "?", so the url passed in must not already carry a query string;
    ''' a path ending in cover.jpg becomes cover.jpg?user_key= followed by the key.
    ''' </summary>
    Friend Shared Function GetImageRequestUrl(ByVal url As String) As String
        Return url & String.Format("?user_key={0}", APIKEY)
    End Function

    ''' <summary>
    ''' Builds the same string as GetImageRequestUrl, wrapped in a Uri; the Uri constructor throws
    ''' if the combined text is not a valid absolute URI.
    ''' </summary>
    Friend Shared Function GetImageRequestUri(ByVal url As String) As Uri
        Return New Uri(url & String.Format("?user_key={0}", APIKEY))
    End Function

#Region "GetTracksAsync"

    ''' <summary>
    ''' Returns Nothing for a blank title or artist, cancellation, HTTP or web-layer errors, other
    ''' failures, a JSON parse failure, or a body that parses to null. Only the general request
    ''' failure and the parse failure go through ReportError, which receives silentMode.
    ''' </summary>
    Public Shared Async Function GetTracksAsync(ByVal itemTitle As String, ByVal artistName As String, ByVal includeImages As Boolean, ByVal ct As CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of TrackResult))
        ___BRDebug.EnterMethod2(DebugMode.Tasks, "")
        ' Both title and artist are required; a string holding only whitespace counts as missing.
        If String.IsNullOrWhiteSpace(itemTitle) Then
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "no itemTitle supplied")
            Return Nothing
        End If
        If String.IsNullOrWhiteSpace(artistName) Then
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "no artist supplied")
            Return Nothing
        End If

        Dim url As String = BASEURL & "track"

        Dim r As String = ""
        Try
            If _SharedHttpClient Is Nothing Then
                ' Replies larger than 1,000,000 bytes make the request fail, which ends in one of
                ' the catch blocks below and returns Nothing.
                _SharedHttpClient = New HttpClient With {.MaxResponseContentBufferSize = 1000000}
            End If

            ' Find track
            Dim requestParams As New List(Of KeyValuePair(Of String, String))
            requestParams.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
            requestParams.Add(New KeyValuePair(Of String, String)("title", itemTitle))
            requestParams.Add(New KeyValuePair(Of String, String)("artist", artistName))
            ' inc names extra fields the service should include in the reply; with images it
            ' becomes "trackComposers,label,sourceUri,images".
            Dim inc As String = "trackComposers,label,sourceUri"
            If includeImages Then inc &= ",images"
            requestParams.Add(New KeyValuePair(Of String, String)("inc", inc))
            ' The parameters travel in the POST body as form-urlencoded content, so title and
            ' artist text is escaped automatically.
            Dim content = New FormUrlEncodedContent(requestParams)

            ' request
            Using response As HttpResponseMessage = Await _SharedHttpClient.PostAsync(url, content, ct)
                ' Any non-success status is raised as HttpRequestException and handled below as a
                ' Nothing result.
                response.EnsureSuccessStatusCode()
                r = Await response.Content.ReadAsStringAsync
            End Using
        Catch ex As OperationCanceledException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetTracksAsync")
            Return Nothing
        Catch ex As HttpRequestException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetReleaseAsync")
            Return Nothing
        Catch ex As WebException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Web layer error, most likely cancelled")
            Return Nothing
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("reading the information for '{0}' by '{1}' from the webserver", itemTitle, artistName), ex, silentMode)
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to request url")
            Return Nothing
        End Try

        Try
            ' Parsing runs on the thread pool so a large reply does not block the caller's
            ' context; a body of "null" gives Nothing and falls through to the last return.
            Dim releases As List(Of TrackResult) = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of TrackResult))(r))
            If releases IsNot Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Tasks, String.Format("Returning {0} items", releases.Count))
                Return releases
            End If
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("parsing the downloaded information for '{0}' by '{1}'", itemTitle, artistName), ex, silentMode)
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to parse json")
            Return Nothing
        End Try

        ___BRDebug.ExitMethod2(DebugMode.Tasks, "Returning no results")
        Return Nothing
    End Function

#End Region

#Region "GetReleasesAsync"

    ''' <summary>
    ''' Works like GetTracksAsync but also limits certainty and result count, and asks for ISRCs.
    ''' When images are wanted it may query a second time with a lower image score.
    ''' </summary>
    Public Shared Async Function GetReleasesAsync(ByVal itemTitle As String, ByVal artistName As String, ByVal includeImages As Boolean, ByVal minimumCertainty As Double, ByVal ct As CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of ReleaseResult))
        ___BRDebug.EnterMethod2(DebugMode.Tasks, "")
        If String.IsNullOrWhiteSpace(itemTitle) Then
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "no itemTitle supplied")
            Return Nothing
        End If
        If String.IsNullOrWhiteSpace(artistName) Then
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "no artist supplied")
            Return Nothing
        End If

        Dim url As String = BASEURL & "release"

        ' The second pass matters only with includeImages. Pass 1 asks for minImageScore 5, and if
        ' no parsed release has images, pass 2 repeats the search with 4. Without images the loop
        ' stops after pass 1.
        For imageScoreLoop As Integer = 1 To 2

            Dim r As String = ""
            Try
                If _SharedHttpClient Is Nothing Then
                    _SharedHttpClient = New HttpClient With {.MaxResponseContentBufferSize = 1000000}
                End If

                ' Find release
                Dim requestParams As New List(Of KeyValuePair(Of String, String))
                requestParams.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
                requestParams.Add(New KeyValuePair(Of String, String)("title", itemTitle))
                requestParams.Add(New KeyValuePair(Of String, String)("artist", artistName))
                ' minimumCertainty is ByVal, so this replacement affects only this call; on pass 2
                ' it already holds 0.7 and is left alone.
                If minimumCertainty.Equals(0) Then minimumCertainty = DEFAULTMINCERTAINTY
                ' InvariantCulture keeps a dot as the decimal separator, so 0.7 is sent as "0.7"
                ' even where the current culture would write "0,7".
                requestParams.Add(New KeyValuePair(Of String, String)("minCertainty", minimumCertainty.ToString(CultureInfo.InvariantCulture)))
                requestParams.Add(New KeyValuePair(Of String, String)("maxResultCount", "10"))
                Dim inc As String = "trackComposers,label,sourceUri,isrc"
                If includeImages Then inc &= ",images"
                requestParams.Add(New KeyValuePair(Of String, String)("inc", inc))
                ' Pass 1 sends "5" and pass 2 sends "4"; without includeImages no image score is
                ' sent at all.
                If includeImages Then requestParams.Add(New KeyValuePair(Of String, String)("minImageScore", If(imageScoreLoop = 1, "5", "4")))
                Dim content = New FormUrlEncodedContent(requestParams)

                ' request
                Using response As HttpResponseMessage = Await _SharedHttpClient.PostAsync(url, content, ct)
                    response.EnsureSuccessStatusCode()
                    r = Await response.Content.ReadAsStringAsync
                End Using
            Catch ex As OperationCanceledException
                ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetReleaseAsync")
                Return Nothing
            Catch ex As HttpRequestException
                ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetReleaseAsync")
                Return Nothing
            Catch ex As WebException
                ___BRDebug.ExitMethod2(DebugMode.Tasks, "Web layer error, most likely cancelled")
                Return Nothing
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format("reading the information for '{0}' by '{1}' from the webserver", itemTitle, artistName), ex, silentMode)
                ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to request url")
                Return Nothing
            End Try

            Try
                Dim releases As List(Of ReleaseResult) = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of ReleaseResult))(r))
                If releases IsNot Nothing Then
                    ' success
                    If includeImages AndAlso imageScoreLoop = 1 Then
                        ' Continue For skips both the return and the Exit For check and starts
                        ' pass 2. Whatever pass 2 returns is used even if it holds no images.
                        If Not releases.Any(Function(release) release.HasImages) Then Continue For
                    End If

                    ___BRDebug.ExitMethod2(DebugMode.Tasks, String.Format("Returning {0} items", releases.Count))
                    Return releases
                End If
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format("parsing the downloaded information for '{0}' by '{1}'", itemTitle, artistName), ex, silentMode)
                ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to parse json")
                Return Nothing
            End Try

            ' Reached only when the reply parsed to null. With images, a null on pass 1 still
            ' leads on to pass 2; without images the search ends here.
            If Not includeImages Then Exit For
        Next

        ' Reached when every pass that ran produced a null parse result.
        ___BRDebug.ExitMethod2(DebugMode.Tasks, "Returning no results")
        Return Nothing
    End Function

#End Region

#Region "GetArtistsAsync"

    ''' <summary>
    ''' Searches artists by name alone and returns at most 10 matches, with the same
    ''' Nothing-on-failure rules as the other searches.
    ''' </summary>
    Public Shared Async Function GetArtistsAsync(ByVal artistName As String, ByVal includeImages As Boolean, ByVal minimumCertainty As Double, ByVal ct As CancellationToken, ByVal silentMode As Boolean) As Task(Of List(Of Artist))
        ___BRDebug.EnterMethod2(DebugMode.Tasks, "")
        If String.IsNullOrWhiteSpace(artistName) Then
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "no artist supplied")
            Return Nothing
        End If

        Dim r As String = ""
        Try
            If _SharedHttpClient Is Nothing Then
                _SharedHttpClient = New HttpClient With {.MaxResponseContentBufferSize = 1000000}
            End If

            ' Find artists
            Dim url As String = BASEURL & "artist"
            Dim requestParams As New List(Of KeyValuePair(Of String, String))
            requestParams.Add(New KeyValuePair(Of String, String)("user_key", APIKEY))
            ' The artist endpoint takes the name in a field called "called", not "artist".
            requestParams.Add(New KeyValuePair(Of String, String)("called", artistName))
            If minimumCertainty.Equals(0) Then minimumCertainty = DEFAULTMINCERTAINTY
            requestParams.Add(New KeyValuePair(Of String, String)("minCertainty", minimumCertainty.ToString(CultureInfo.InvariantCulture)))
            requestParams.Add(New KeyValuePair(Of String, String)("maxResultCount", "10"))
            ' Unlike the track and release searches, inc is left out entirely unless images are
            ' requested.
            If includeImages Then
                Dim inc As String = ""
                inc = "images"
                requestParams.Add(New KeyValuePair(Of String, String)("inc", inc))
            End If
            Dim content = New FormUrlEncodedContent(requestParams)

            ' request
            Using response As HttpResponseMessage = Await _SharedHttpClient.PostAsync(url, content, ct)
                response.EnsureSuccessStatusCode()
                r = Await response.Content.ReadAsStringAsync
            End Using
        Catch ex As OperationCanceledException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetArtistAsync")
            Return Nothing
        Catch ex As HttpRequestException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Cancel requested in GetReleaseAsync")
            Return Nothing
        Catch ex As WebException
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "Web layer error, most likely cancelled")
            Return Nothing
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("reading the information for the artist '{0}' from the webserver", artistName), ex, silentMode)
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to request url")
            Return Nothing
        End Try

        Try
            ' Although the variable is named releases, the list holds Artist models parsed from
            ' the reply.
            Dim releases As List(Of Artist) = Await Task.Run(Function() Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Artist))(r))
            If releases IsNot Nothing Then
                ' success
                ___BRDebug.ExitMethod2(DebugMode.Tasks, String.Format("Returning {0} items", releases.Count))
                Return releases
            End If
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("parsing the downloaded information for the artist '{0}'", artistName), ex, silentMode)
            ___BRDebug.ExitMethod2(DebugMode.Tasks, "failed to parse json")
            Return Nothing
        End Try

        ' Reached only when the reply parsed to null, for example a body of "null".
        ___BRDebug.ExitMethod2(DebugMode.Tasks, "Returning no results")
        Return Nothing
    End Function


#End Region

End Class
End Namespace
