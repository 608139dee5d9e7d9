' Implements an import source that polls one podcast feed and hands at most one new audio episode
' per check to the importer group. StartupAsync must run first: it stores the group and creates
' the feed reader, which GetNewFilesAsync and DoPostImportAsync then share. GetNewFilesAsync
' reports the newest supported episode through the GotNewFilesCompleted event, DownloadFileAsync
' streams it into a temp file, and DoPostImportAsync records its publication date so the same
' episode is skipped on the next check. One lazily created HttpClient serves every download.
Imports GaldeLio.Common6
Imports FluentFTP
Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

Public Class ImportSourcePodcast
    Implements IImportSource
    ''' <summary>
    ''' Raised once per GetNewFilesAsync call, carrying the list of new files (empty when nothing
    ''' was found or an error occurred).
    ''' </summary>
    Public Event GotNewFilesCompleted As IImportSource.GotNewFilesCompletedEventHandler Implements IImportSource.GotNewFilesCompleted

    Public Property ImporterGroup As ImporterGroup Implements IImportSource.ImporterGroup
    ''' <summary>
    ''' Set only by a successful StartupAsync and cleared by ShutdownAsync.
    ''' </summary>
    Private _PodcastReader As PodcastReader
    Private _HttpClient As System.Net.Http.HttpClient

    ''' <summary>
    ''' Creates the shared client on first use with a 30-second timeout, so later downloads reuse
    ''' the same instance.
    ''' </summary>
    Private Sub EnsureHttpClient()
        If _HttpClient Is Nothing Then
            _HttpClient = HttpController.GetCustomHttpClient(TimeSpan.FromSeconds(30))
        End If
    End Sub
    ''' <summary>
    ''' Needs no preparation before a check, so it completes at once.
    ''' </summary>
    Public Async Function BeginSourceCheckAsync() As Task Implements IImportSource.BeginSourceCheckAsync
        Await Task.CompletedTask
    End Function

    Public Async Function EndSourceCheckAsync() As Task Implements IImportSource.EndSourceCheckAsync
        Await Task.CompletedTask
    End Function
    ''' <summary>
    ''' must raise the event to pass the table of files into DAL Archived
    ''' </summary>
    ''' <returns></returns>
    Public Async Function GetNewFilesAsync() As Task Implements IImportSource.GetNewFilesAsync
        Await Task.CompletedTask
        EnsureHttpClient()

        Dim files As New List(Of ImporterGroups.ImporterGroup.FileInformation)
        Try
            ' On a failed read the feed path and the reader's error message are logged, and the
            ' Finally block still raises the event with an empty list.
            If Not _PodcastReader.ReadFeed(Nothing) Then
                ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.FailedToReadPodcastValueErrorText, ImporterGroup.Settings.PodcastSourcePath, _PodcastReader.Exception.Message))
                Exit Try
            End If
            If Not _PodcastReader.HasNewItem Then Exit Try
            Dim nextItem = _PodcastReader.GetLatestItem
            ' If the importer's DAL list already has this feed path with an up-to-date publication
            ' date, the item is marked as taken without importing anything.
            If ImporterGroup.FileIsInDALAndUpToDate(ImporterGroup.Settings.PodcastSourcePath, nextItem.PubDateUtc) Then
                'no news. this is just a new feed item ..
                _PodcastReader.GotLatestItem()
                Exit Try
            End If
            ' Only the first enclosure is looked at; an item with no audio enclosure is marked as
            ' taken and skipped.
            Dim audioItem = nextItem.AudioItems.FirstOrDefault
            If audioItem Is Nothing Then
                _PodcastReader.GotLatestItem()
                Exit Try
            End If
            ' A missing type gives Nothing, which matches no case and falls to the
            ' unsupported-format branch.
            Select Case audioItem.Type?.ToLower
                Case "audio/x-wav", "audio/mpeg", "audio/mp3", "audio/x-mp3", "audio/mp2", "audio/ogg",
                     "application/ogg", "audio/mp4", "audio/aac", "audio/m4a", "audio/opus", "audio/flac"
                    'yes we have something nice that is not Libre Fm's stuff
                    Dim link = audioItem.Link.ToString
                    Dim uri As New System.Uri(link)
                    ' LastModified holds the publication date in local time; DoPostImportAsync
                    ' later passes it to UpdateDALList.
                    Dim newFile As New ImporterGroups.ImporterGroup.FileInformation() With {.AbsoluteOriginalPath = link, .LastModified = nextItem.PubDateUtc.ToLocalTime}
                    Try
                        'Extract just the filename
                        newFile.Name = Path.GetFileName(link)
                        newFile.AbsoluteOriginalPath = audioItem.Link.ToString()
                        newFile.SourceFileNotes = audioItem.Link.ToString()
                    Catch ex As Exception
                        Try
                            newFile.Name = ___BRGeneral.SanitiseFilename(nextItem.Title, "")
                        Catch ex2 As Exception
                            newFile.Name = nextItem.Title
                        End Try
                    End Try
                    'All good - store the info
                    files.Add(newFile)
                Case Else
                    ' Unsupported types are logged and marked as taken so the same item is not
                    ' offered again.
                    ImporterGroup.AddToLog(String.Format(My.Resources.DatabaseResources.UnsupportedAudioFormatValueText, audioItem.Type?.ToLower))
                    _PodcastReader.GotLatestItem()


            End Select

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        Finally
            ' Runs on every path, including Exit Try and exceptions, so the importer always
            ' receives exactly one completion event per check.
            RaiseEvent GotNewFilesCompleted(Me, New ImporterNewFilesEventArgs(files))
        End Try

    End Function

    Public Async Function DownloadFileAsync(fileInfo As ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As Task Implements IImportSource.DownloadFileAsync
        ImporterGroup.Progress.MultiLineCaption = Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.DownloadingEllipsisText

        Try
            ' Removes any file left at the previous local path; failures are ignored because the
            ' file may not exist.
            GeneralEx.DFSDelete(fileInfo.LocalPath)
        Catch ex As Exception

        End Try

        Dim totalReadBytes As Long
        EnsureHttpClient()
        ' ResponseHeadersRead lets the body be streamed to disk instead of buffered in memory.
        Using sentMessage As New Net.Http.HttpRequestMessage(Net.Http.HttpMethod.Get, fileInfo.AbsoluteOriginalPath.ToString), response = Await _HttpClient.SendAsync(sentMessage, Net.Http.HttpCompletionOption.ResponseHeadersRead, cancellationToken)
            ' Ensure the download was successful
            If response.StatusCode <> Net.HttpStatusCode.OK Then
                ' Any status other than 200 aborts the download, e.g. a 404 reports the URL
                ' together with the code 404.
                Throw New Exception(String.Format(My.Resources.DatabaseResources.CouldNotDownloadValueErrorText, fileInfo.AbsoluteOriginalPath, CInt(response.StatusCode), response.StatusCode))
            End If
            ' Prevent enormous files from overwhelming resources
            Dim fileLength = response.Content.Headers.ContentLength
            ' When the server sends no Content-Length, the nullable comparison yields Nothing and
            ' the size check is skipped.
            If fileLength > Integer.MaxValue Then
                Throw New Exception(String.Format(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.FileValueExceedsMaximumLengthOfValueText, fileInfo.AbsoluteOriginalPath, Integer.MaxValue))
            End If

            ' Start downloading the file
            fileInfo.LocalPath = Path.Combine(Path.GetTempPath, "podcast")
            ' The temp file name gets an extension matching the response's media type; a type not
            ' listed here leaves the name "podcast" with no extension.
            Select Case response.Content.Headers.ContentType?.MediaType?.ToLower
                Case "audio/x-wav"
                    fileInfo.LocalPath &= ".wav"
                Case "audio/mpeg", "audio/mp3", "audio/x-mp3"
                    fileInfo.LocalPath &= ".mp3"
                Case "audio/mp2"
                    fileInfo.LocalPath &= ".mp2"
                Case "audio/ogg", "application/ogg"
                    fileInfo.LocalPath &= ".ogg"
                Case "audio/mp4"
                    'mp4 used for video elsewhere, but docs imply this mimetype is used for mp4 audio
                    fileInfo.LocalPath &= ".mp4"
                Case "audio/aac"
                    'aac
                    fileInfo.LocalPath &= ".aac"
                Case "audio/m4a"
                    fileInfo.LocalPath &= ".m4a"
                Case "audio/opus"
                    fileInfo.LocalPath &= ".opus"
                Case "audio/flac"
                    fileInfo.LocalPath &= ".flac"

            End Select
            Using input = Await response.Content.ReadAsStreamAsync()

                Dim buffer(4095) As Byte
                Dim count As Long
                Using outstream As New FileStream(fileInfo.LocalPath, FileMode.Create, FileAccess.ReadWrite)
                    Do
                        ' Reads in 4096-byte chunks and honours the cancellation token between
                        ' reads.
                        count = Await input.ReadAsync(buffer, 0, buffer.Length, cancellationToken)
                        If count = 0 Then
                            ' EOF reached
                            Exit Do
                        End If
                        outstream.Write(buffer, 0, count)
                        totalReadBytes += count
                        If response.Content.Headers.ContentLength.HasValue Then
                            ' Percentage of bytes received, e.g. 1,048,576 of 4,194,304 bytes
                            ' gives 25.
                            ImporterGroup.Progress.CurrentActionProgress = (totalReadBytes / response.Content.Headers.ContentLength) * 100
                        End If
                    Loop
                End Using
            End Using
        End Using
    End Function
    ''' <summary>
    ''' effectivel posting to archived DAL
    ''' </summary>
    ''' <param name="fileInfo"></param>
    ''' <returns></returns>
    Public Async Function DoPostImportAsync(fileInfo As ImporterGroups.ImporterGroup.FileInformation) As Task(Of Boolean) Implements IImportSource.DoPostImportAsync
        Await Task.CompletedTask
        ' Marks the feed item as taken and stores its date in the DAL list, which is what makes
        ' the check in GetNewFilesAsync skip it next time.
        _PodcastReader.GotLatestItem()
        ImporterGroup.UpdateDALList(ImporterGroup.Settings.PodcastSourcePath, fileInfo.LastModified)
        'Set the pod cast as complete for this one
        fileInfo.PostImportDone = True
        Return True

    End Function

    Public Async Function StartupAsync(group As ImporterGroup, database As MyriadDatabase) As Task(Of BooleanResult) Implements IImportSource.StartupAsync
        Await Task.CompletedTask
        ' Assigned before the reader is created because Init reads the feed path from this group's
        ' settings.
        ImporterGroup = group 'because we create the reader here, town early to do this
        Try
            Dim podcastReader As New PodcastReader
            Dim result = podcastReader.Init(New SyndicationPodcastProvider, ImporterGroup?.Settings?.PodcastSourcePath)
            ' The reader is kept only when Init succeeds; otherwise the field keeps its previous
            ' value and the failed result is returned.
            If CommonMethods.IsSuccess(result) Then
                _PodcastReader = podcastReader
            End If
            Return result
        Catch ex As Exception
            ' Exceptions are reported and returned as a failed result rather than thrown.
            Return New BooleanResult(___BRDebug.ReportError("creating the Podcast Reader", ex, True), ex)
        End Try


    End Function
    ''' <summary>
    ''' shut down the reader
    ''' </summary>
    ''' <returns></returns>
    Public Async Function ShutdownAsync() As Task Implements IImportSource.ShutdownAsync
        Await Task.CompletedTask
        ' Drops the reader, so StartupAsync must run again before the next check.
        _PodcastReader = Nothing
    End Function


End Class
