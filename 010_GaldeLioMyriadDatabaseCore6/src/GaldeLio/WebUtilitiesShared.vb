Imports GaldeLio.MyriadDatabaseCore6
Imports System.IO
Imports System.Net.Http
Imports GaldeLio.Common6.___BRGeneral
Imports GaldeLio.Localisation

Namespace Global.GaldeLio

    <NotLocalizableAttribute()>
    Public Class WebUtilitiesShared

        Public Shared Function OpenWebpage(ByVal url As String) As Boolean
            If String.IsNullOrWhiteSpace(url) Then
                Return False
            End If
            If url.Contains(":\") Then
                If Not url.StartsWith("file://", StringComparison.InvariantCultureIgnoreCase) Then
                    url = "file://" & url.Replace("\", "/")
                End If
            Else
                If Not url.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) Then
                    url = "http://" & url
                End If
            End If

            ' A failure to launch the handler is reported as False rather than thrown.
            Try
                System.Diagnostics.Process.Start(url)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Get a shared HttpClient for the application to use
        ''' </summary>
        ''' <remarks>
        ''' If you initialise the shared client then use this to make requests to any URL it will be by the application programatically
        ''' If you need to make requests to end user specified URLs then make a separate HttpClient with specific settings for those
        ''' </remarks>
        Public Shared ReadOnly Property SharedHttpClient As HttpClient
            Get
                ' Created on first access and reused afterwards.
                If _SharedHttpClient Is Nothing Then
                    InitialiseSharedHttpClient()
                End If
                Return _SharedHttpClient
            End Get
        End Property

        ''' <summary>
        ''' Returns a sanitised application name, ideal for safe use within a User Agent string.
        ''' </summary>
        ''' <returns>A safe application name string.</returns>
        Private Shared Function GetSanitizedAppName() As String
            ' Example: "My App 2!" becomes "My-App-2-" after the first replace, then "My-App-2"
            ' after trimming.
            Dim appName As String = GetApplicationProductName()
            If String.IsNullOrWhiteSpace(appName) Then
                appName = "BrUtility"
            End If
            ' Strip any illegal characters from app name to prevent possible exceptions with parsing user agent.
            ' Spaces are converted to hyphens, invalid characters are removed.
            Return System.Text.RegularExpressions.Regex.Replace(
                System.Text.RegularExpressions.Regex.Replace(appName, "[^A-Za-z0-9._-]+", "-"),
                "-{2,}", "-").Trim("-"c, "."c, "_"c)
        End Function

        Private Shared Sub InitialiseSharedHttpClient()
            ' Buffered reads are capped at 1,000,000 bytes, so a larger body fails
            ' GetByteArrayAsync and ResponseContentRead requests.
            SyncLock _SharedHttpClientLock
                If _SharedHttpClient IsNot Nothing Then Return
                Dim client As New HttpClient With {.MaxResponseContentBufferSize = 1000000}
                client.DefaultRequestHeaders.UserAgent.Clear()
                Dim appName As String = GetSanitizedAppName()
                Dim AppVerString As String = GetApplicationVersionString()
                ' ParseAdd throws FormatException on a malformed value. The sanitised name and the
                ' "6.0" fallback keep the header in a parseable product/version form.
                If String.IsNullOrWhiteSpace(AppVerString) Then AppVerString = "6.0"
                Dim userAgent As String = GetUserAgent(AppVerString, appName)
                client.DefaultRequestHeaders.UserAgent.ParseAdd(userAgent)
                Threading.Volatile.Write(_SharedHttpClient, client)
            End SyncLock
        End Sub

        Private Shared Function GetUserAgent(ByVal verString As String, appName As String) As String
            Return appName & "/" & verString & " " &
                    "(https://www.vendor.example mailto:support@vendor.example)"
        End Function

        Private Shared Sub InitialiseSharedPresignedHttpClient()
            ' The proxy is bypassed, which is the only difference from SharedHttpClient.
            Dim handler As New HttpClientHandler With {.UseProxy = False}
            _SharedPreSignedHttpClient = New HttpClient(handler) With {.MaxResponseContentBufferSize = 1000000}
            _SharedPreSignedHttpClient.DefaultRequestHeaders.UserAgent.Clear()

            Dim appName As String = GetSanitizedAppName()
            Dim AppVerString As String = GetApplicationVersionString()
            If String.IsNullOrWhiteSpace(AppVerString) Then AppVerString = "6.0"
            Dim userAgent As String = GetUserAgent(AppVerString, appName)
            _SharedPreSignedHttpClient.DefaultRequestHeaders.UserAgent.ParseAdd(userAgent)
        End Sub


        ''' <summary>
        ''' Get a shared HttpClient for the application to use, with client-side proxy disabled
        ''' </summary>
        ''' <remarks>
        ''' This shared client is ideal for requesting resources from pre-signed URLs, particularly those from S3 buckets.
        ''' If you initialise the shared client then use this to make requests to any URL it will be by the application programatically.
        ''' If you need to make requests to end user specified URLs then make a separate HttpClient with specific settings for those.
        ''' </remarks>
        Public Shared ReadOnly Property SharedPreSignedHttpClient As HttpClient
            Get
                If _SharedPreSignedHttpClient Is Nothing Then
                    InitialiseSharedPresignedHttpClient()
                End If
                Return _SharedPreSignedHttpClient
            End Get
        End Property

        ''' <summary>
        ''' Any failure, including exceeding the buffer cap, returns Nothing instead of throwing, so
        ''' callers must check for Nothing.
        ''' </summary>
        Public Shared Async Function GetUrlContentsAsync(url As String, httpClient As HttpClient) As Task(Of Byte())
            Try
                Return Await httpClient.GetByteArrayAsync(url)
            Catch
                Return Nothing
            End Try
        End Function

        Public Shared Async Function GetURLContentsAsStringAsync(url As String, ct As Threading.CancellationToken) As Task(Of String)
            If _SharedHttpClient Is Nothing Then InitialiseSharedHttpClient()
            Return Await GetURLContentsAsStringAsync(url, _SharedHttpClient, ct)
        End Function


        ''' <summary>
        ''' A Nothing client falls back to the shared client. Failure or cancellation returns "".
        ''' The status code is not checked, so an error response body comes back as text.
        ''' </summary>
        Public Shared Async Function GetURLContentsAsStringAsync(url As String, httpClient As HttpClient, ct As Threading.CancellationToken) As Task(Of String)
            If httpClient Is Nothing Then
                If _SharedHttpClient Is Nothing Then InitialiseSharedHttpClient()
                httpClient = _SharedHttpClient
            End If
            Try
                Using response As HttpResponseMessage = Await httpClient.GetAsync(url, HttpCompletionOption.ResponseContentRead, ct)
                    Return Await response.Content.ReadAsStringAsync()
                End Using
            Catch
                Return ""
            End Try
        End Function


        Public Shared Async Function DownloadPresignedAsync(ByVal url As String, outputPath As String) As Task
            Dim wc = SharedPreSignedHttpClient

            ' Stream directly from the remote storage to the local file, copy in chunks in memory
            ' http://stackoverflow.com/questions/10417024/asynchronously-convert-an-http-stream-download-to-a-file-stream-upload-in-c-sha
            Using response As HttpResponseMessage = Await wc.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)
                ' A non-success status throws before the file is opened, so a failed request
                ' leaves any existing file untouched.
                response.EnsureSuccessStatusCode()

                ' FileMode.Create truncates an existing file. FileShare.None blocks other access
                ' until the copy ends. Unlike the other methods, errors propagate to the caller.
                Using fileStream As New FileStream(outputPath, FileMode.Create, FileAccess.Write, FileShare.None)
                    Await response.Content.CopyToAsync(fileStream)
                End Using

            End Using
        End Function

        Public Shared Async Function GetUrlContentsAsync(url As String) As Task(Of Byte())
            If _SharedHttpClient Is Nothing Then InitialiseSharedHttpClient()
            Return Await GetUrlContentsAsync(url, _SharedHttpClient)
        End Function

#Region "Private members"
        ''' <summary>
        ''' Both fields stay Nothing until a property or a download method initialises them.
        ''' </summary>
        Private Shared _SharedHttpClient As HttpClient
        Private Shared _SharedPreSignedHttpClient As HttpClient
        Private Shared ReadOnly _SharedHttpClientLock As New Object()

#End Region

    End Class
End Namespace
