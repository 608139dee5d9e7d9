Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

Public Class ImportSourceHttp
    Implements IImportSource

    Public Event GotNewFilesCompleted As IImportSource.GotNewFilesCompletedEventHandler Implements IImportSource.GotNewFilesCompleted

    Public Property ImporterGroup As ImporterGroups.ImporterGroup Implements IImportSource.ImporterGroup

    Private _httpClient As HttpClient

    Private Sub EnsureHttpSourceHttpClient()
        ' One client per instance, reused across downloads until ShutdownAsync clears it.
        If _httpClient IsNot Nothing Then Exit Sub

        Dim groupsettings = ImporterGroup.Settings

        If _httpClient Is Nothing Then
            ' Initialize credentials if required
            If groupsettings.RequiresCredentials Then
                ' PreAuthenticate sends credentials on later requests without waiting for a
                ' challenge.
                Dim handler As New HttpClientHandler() With {
                    .Credentials = New Net.NetworkCredential(groupsettings.Username, groupsettings.Password),
                    .PreAuthenticate = True
                }

                _httpClient = New HttpClient(handler) With {
                .Timeout = TimeSpan.FromSeconds(30)
            }
            Else
                _httpClient = New HttpClient() With {
                   .Timeout = TimeSpan.FromSeconds(30)
            }
            End If
        End If
    End Sub

    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        Await Task.CompletedTask
        ' Nothing to do with HTTP sources
    End Function

    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync
        Await Task.CompletedTask
        ' Nothing to do with HTTP sources
    End Function

    ''' <summary>
    ''' Tests and if necessary adds a file to the queue
    ''' </summary>
    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        ' Defaults to queueing, so a failed HEAD check (not found, timeout, any exception)
        ' still queues the file. Without a Last-Modified header, lm stays the default Date.
        Dim add As Boolean = True
        Dim lm As Date

        ' Get the http location
        Dim uri As String = ImporterGroup.Settings.HttpSourcePath

        ' Check if the file has been modified since the last successful import
        Try
            Using request As New HttpRequestMessage(HttpMethod.Head, uri)
                ' The freshness check goes through the shared HttpController, not this class's
                ' own client.
                Using response = Await HttpController.Instance.SendAsync(request, HttpCompletionOption.ResponseHeadersRead)
                    If response.Content.Headers.LastModified.HasValue Then
                        ' Converted to UTC so it compares consistently with the recorded
                        ' import time.
                        lm = response.Content.Headers.LastModified.Value.UtcDateTime

                        ' Compare the file's last modified time with the last importer run time
                        If ImporterGroup.FileIsInDALAndUpToDate(uri, lm) Then
                            add = False
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            'Not found or other problem
            ___BRDebug.AppendException2(ex)
        End Try

        ' If the file is newer, add it to the queue
        If add Then
            ' Name is the path part of the URI only, without host or query.
            Dim fi As New ImporterGroups.ImporterGroup.FileInformation With {.AbsoluteOriginalPath = uri, .Name = New Uri(uri).LocalPath, .LastModified = lm}

            ' Store the HTTP URL in the source notes
            fi.SourceFileNotes = uri
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(New ImporterGroups.ImporterGroup.FileInformation() {fi}.ToList))
        Else
            ___BRDebug.Append2(DebugMode.Importer, $"Resource {uri} last modified at {lm}, not newer since downloaded")
            ' An empty list is still raised, so listeners always receive exactly one event per
            ' check.
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(New List(Of ImporterGroups.ImporterGroup.FileInformation)))
        End If
    End Function

    Public Async Function DownloadFileAsync(fileInfo As ImporterGroups.ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As Task Implements IImportSource.DownloadFileAsync


        Dim url As String = ImporterGroup.Settings.HttpSourcePath
        Dim filename As String = Path.GetFileName(url)
        If String.IsNullOrWhiteSpace(filename) Then
            ' Covers addresses ending in a slash, where the URL yields no file name.
            filename = "HttpAudio"
        End If

        ' Generate a local file path early
        Dim localFilePath As String = Path.Combine(Path.GetTempPath(), ImporterGroup.Reference.ToString & "###" & filename)
        fileInfo.LocalPath = localFilePath

        ' Ensure the HTTP client is prepared
        EnsureHttpSourceHttpClient()
        Dim downloaded As Boolean
        Try
            ' Start the download
            Using response = Await _httpClient.GetAsync(url, HttpCompletionOption.ResponseHeadersRead, cancellationToken)
                response.EnsureSuccessStatusCode()
                ' An extension is added only when the name has none, and only to
                ' fileInfo.LocalPath. Media types not listed leave the path unchanged.
                If String.IsNullOrWhiteSpace(Path.GetExtension(fileInfo.LocalPath)) Then
                    'Attempt to set file extension
                    Select Case response.Content.Headers.ContentType.MediaType.ToLower
                        Case "audio/x-wav"
                            fileInfo.LocalPath &= ".wav"
                        Case "audio/mpeg", "audio/mp3", "audio/x-mp3"
                            fileInfo.LocalPath &= ".mp3"
                        Case "audio/mp2"
                            fileInfo.LocalPath &= ".mp2"
                        Case "audio/ogg", "application/ogg"
                            fileInfo.LocalPath &= ".ogg"
                        Case "audio/mp4"
                            fileInfo.LocalPath &= ".mp4"
                        Case "audio/aac"
                            fileInfo.LocalPath &= ".aac"
                        Case "audio/m4a"
                            fileInfo.LocalPath &= ".m4a"
                        Case "audio/opus"
                            fileInfo.LocalPath &= ".opus"
                        Case "audio/flac"
                            fileInfo.LocalPath &= ".flac"
                    End Select
                    localFilePath = fileInfo.LocalPath
                End If

                Using stream = Await response.Content.ReadAsStreamAsync
                    Dim totalBytesRead As Long = 0
                    Dim buffer(4095) As Byte
                    Dim bytesRead As Long

                    ' Open the file stream (update if file already exists)
                    Using fileStream As New FileStream(localFilePath, FileMode.Create, FileAccess.ReadWrite)
                        Do
                            bytesRead = Await stream.ReadAsync(buffer, 0, buffer.Length, cancellationToken)
                            If bytesRead = 0 Then Exit Do ' End of file
                            fileStream.Write(buffer, 0, CInt(bytesRead))
                            ' Update total bytes read and report progress
                            totalBytesRead += bytesRead

                            'Progress
                            Dim prgGroup = ImporterGroup.Progress
                            ' Progress is reported only when the server sent a positive
                            ' Content-Length. For example, 2048 of 8192 bytes gives 25.
                            If prgGroup IsNot Nothing AndAlso response.Content.Headers.ContentLength.GetValueOrDefault > 0 Then
                                prgGroup.CurrentActionProgress = ((totalBytesRead / response.Content.Headers.ContentLength) * 100)
                            End If
                        Loop
                    End Using
                End Using
            End Using
            downloaded = True

            ' Handle renaming on timestamp change
            Dim newName As String = Path.GetFileName(fileInfo.AbsoluteOriginalPath)
            If newName > "" AndAlso String.IsNullOrWhiteSpace(Path.GetExtension(newName)) Then newName &= Path.GetExtension(localFilePath)
            Dim newPath As String = Path.Combine(Path.GetDirectoryName(localFilePath), newName)

            ' Check if the file already exists and delete it if necessary
            Try
                ' RenameFile throws when the target already exists, so any old copy is removed
                ' first. Delete errors are ignored here and surface at the rename instead.
                If File.Exists(newPath) Then
                    GeneralEx.DFSDelete(newPath)
                End If
            Catch
            End Try

            ' Rename the file and update the FileInfo path
            My.Computer.FileSystem.RenameFile(localFilePath, newName)

            fileInfo.LocalPath = newPath
        Catch
            fileInfo.LocalPath = localFilePath
            ' A failed rename keeps the downloaded file under its temporary name; a failed
            ' download is reported, unless it was cancelled, which the caller checks itself.
            If Not downloaded AndAlso Not cancellationToken.IsCancellationRequested Then Throw
        End Try

    End Function
    Public Async Function DoPostImportAsync(fileInfo As ImporterGroups.ImporterGroup.FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync
        Dim result As Boolean
        Await Task.CompletedTask

        'Add to database importer record
        ImporterGroup.UpdateDALList(ImporterGroup.Settings.HttpSourcePath, fileInfo.LastModified)

        'Delete temp file
        Try
            ' Delete errors are ignored, and the method always reports success.
            System.IO.File.Delete(fileInfo.LocalPath)
        Catch
        End Try

        fileInfo.PostImportDone = True
        result = True
        Return result
    End Function

    Public Async Function StartupAsync(group As ImporterGroups.ImporterGroup, database As MyriadDatabase) As Task(Of BooleanResult) Implements IImportSource.StartupAsync
        Await Task.CompletedTask
        ImporterGroup = group

        Return BooleanResult.TrueResult
    End Function

    Public Async Function ShutdownAsync() As Task Implements IImportSource.ShutdownAsync
        ' Cleanup if necessary
        Await Task.CompletedTask
        ' Dropping the client makes the next download build a new one from the current group
        ' settings.
        _httpClient?.Dispose()
        _httpClient = Nothing
    End Function
End Class
