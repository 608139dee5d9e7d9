Imports System.IO
Imports System.Net.Http
Imports System.Threading

Public Class WebUtilitiesShared

    ''' <summary>
    ''' Open a webpage in the browser
    ''' </summary>
    ''' <param name="url">Url to open</param>
    Public Shared Function OpenWebpage(url As String) As Boolean

        If String.IsNullOrWhiteSpace(url) Then
            Return False
        Else
            If url.Contains(":\") = True Then
                If url.StartsWith("file://", StringComparison.InvariantCultureIgnoreCase) = False Then
                    url = "file://" & url.Replace("\", "/")
                End If
            Else
                If url.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) = False Then
                    url = "http://" & url
                End If
            End If
        End If

        Try
            ' UseShellExecute hands the URL to the shell, which opens it in the default browser or
            ' file handler; any launch failure returns False.
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Quick artist lookup
    ''' </summary>
    ''' <param name="database">Database to use</param>
    ''' <param name="artistName">Name of the artist</param>
    Public Shared Function QuickArtistLookup(database As MyriadDatabase, artistName As String) As Boolean

        If database Is Nothing Then Return False

        artistName = artistName.Trim
        If artistName = "" Then Return False
        ' The name is URL-encoded before substitution, so 'Some Name' becomes 'Some+Name'. Both
        ' placeholder spellings are replaced without regard to letter case. An empty template
        ' makes Replace return Nothing, which OpenWebpage rejects with False.
        artistName = Net.WebUtility.UrlEncode(artistName)

        Dim currentUrl As String = database.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.Artist).Url
        Dim newUrl As String = Replace(currentUrl, "<ARTIST>", artistName, , , CompareMethod.Text)
        newUrl = Replace(newUrl, "<ARTISTNAME>", artistName, , , CompareMethod.Text)
        Return OpenWebpage(newUrl)

    End Function

    ''' <summary>
    ''' Quick item title lookup
    ''' </summary>
    ''' <param name="database">Database to use</param>
    ''' <param name="itemTitle">Item title</param>
    Public Shared Function QuickTitleLookup(database As MyriadDatabase, itemTitle As String) As Boolean

        If database Is Nothing Then Return False

        itemTitle = itemTitle.Trim
        If itemTitle = "" Then Return False
        ' Same steps as the artist lookup, using the Title search template and its <TITLE> or
        ' <ITEMTITLE> placeholders.
        itemTitle = Net.WebUtility.UrlEncode(itemTitle)

        Dim currentUrl As String = database.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.Title).Url
        Dim newUrl As String = Replace(currentUrl, "<TITLE>", itemTitle, , , CompareMethod.Text)
        newUrl = Replace(newUrl, "<ITEMTITLE>", itemTitle, , , CompareMethod.Text)
        Return OpenWebpage(newUrl)

    End Function

    ''' <summary>
    ''' Created on first use by this property or by either download function, each applying the same
    ''' 1,000,000-byte response buffer cap, so later calls reuse one client.
    ''' </summary>
    Private Shared _SharedHttpClient As HttpClient
    Public Shared ReadOnly Property SharedHttpClient As HttpClient
        Get
            If _SharedHttpClient Is Nothing Then
                _SharedHttpClient = New HttpClient
                _SharedHttpClient.MaxResponseContentBufferSize = 1000000
            End If
            Return _SharedHttpClient
        End Get
    End Property

    Public Shared Async Function GetURLContentsAsync(url As String) As Threading.Tasks.Task(Of Byte())
        If _SharedHttpClient Is Nothing Then
            _SharedHttpClient = New HttpClient
            _SharedHttpClient.MaxResponseContentBufferSize = 1000000
        End If

        Try
            ' GetByteArrayAsync throws on a non-success status or on a body over the buffer cap;
            ' every such failure yields Nothing.
            Return Await _SharedHttpClient.GetByteArrayAsync(url)
        Catch

        End Try
        Return Nothing
    End Function

    Public Shared Async Function GetURLContentsAsStringAsync(url As String, ct As CancellationToken) As Threading.Tasks.Task(Of String)
        If _SharedHttpClient Is Nothing Then
            _SharedHttpClient = New HttpClient
            _SharedHttpClient.MaxResponseContentBufferSize = 1000000
        End If

        ' ResponseContentRead waits for the whole body before GetAsync completes, so the token can
        ' cancel the download itself. The status code is not checked, so an error page's body
        ' comes back as text, while failure or cancellation returns an empty string.
        Try
            ' Make your request and keep the returned HttpResponseMessage object.
            Using response As HttpResponseMessage = Await _SharedHttpClient.GetAsync(url, System.Net.Http.HttpCompletionOption.ResponseContentRead, ct)

                ' Read the result as a string asynchronously.
                Dim result As String = Await response.Content.ReadAsStringAsync()
                Return result

            End Using
        Catch

        End Try
        Return ""
    End Function

End Class
