' Polls the configured text source for new stories and runs each one through ProcessStoryAsync,
' then picks up audio files and saves the latest RSS feed values. Control passes through the guard
' checks, a fresh cancellation token, an optional FTP connection, fetching the story list and a
' per-story loop in which each story's errors are logged and do not stop the loop. A final block
' then clears temp files and writes the last-checked record. CheckingInProgress and _CanStopEvent
' are cleared and signalled there, so other code can wait for a run to finish.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports FluentFTP
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture.Audio
Imports GaldeLio.MyriadNewsDatabaseCore6.Stories


Namespace MyriadNewsDatabaseCore6.Sources

    Partial Public Class NewsSource
        Implements INotifyPropertyChanged, IDisposable, IProgress(Of FtpProgress)

#Region "Folder Monitoring"

#Region "Check for New Stories"
        ''' <summary>
        ''' Returns False only when there is no configuration or a check is already running.
        ''' Otherwise it returns True once the final bookkeeping succeeds, because errors in the
        ''' main block are logged, not rethrown.
        ''' </summary>
        Private Async Function CheckForNewStoriesAsync() As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.News)

            If Me.Configuration Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.News, "No Settings")
                Return False
            End If

            If Me.CheckingInProgress Then
                ___BRDebug.ExitMethod2(DebugMode.News, "Already checking")
                Return False
            End If

            ' Resetting here makes anything waiting on _CanStopEvent block until the finally block
            ' sets it again at the end of this run.
            Me._CanStopEvent.Reset()
            Me.CheckingInProgress = True
            Me.TimeToNextCheck = "Now"

            ' The previous run's token source is disposed before it is replaced, and every
            ' cancellation check below reads this new instance.
            Me.CheckForNewStoriesCts?.Dispose()
            Me.CheckForNewStoriesCts = New CancellationTokenSource()

            ' These stay Nothing unless a story is processed successfully. When several stories
            ' succeed, the last one overwrites the earlier values, and those are what get written
            ' to the database at the end.
            Dim StoryId As Date?
            Dim StoryGuid As Guid?
            Dim StoryReference As Integer?

            Try

                Dim Database = Me.NewsDatabase.MyriadDatabase.Media

                Dim TextSource = Me.Configuration.TextConfiguration

                ' If the FTP client cannot be set up, Exit Try skips the story fetch but still
                ' reaches the final block, so the last-checked time is written anyway.
                If Me.Configuration.RequiresFtp Then
                    If Not Await Me.EnsureFtpClientAsync() Then
                        Exit Try
                    End If
                End If

                Progress.MultiLineCaption = Nothing

                Dim NewStories As New List(Of NewStoryInfo)

                ' All three branches make the same call. Any other source type leaves the list
                ' empty, so the loop below does nothing.
                If TextSource IsNot Nothing Then
                    Select Case Me.Configuration.TextConfigurationType
                        Case NewsSourceTextBase.TextSourceTypeEnum.Folder
                            NewStories = Await TextSource.GetNewStoriesAsync(Me, CheckForNewStoriesCts.Token)
                        Case NewsSourceTextBase.TextSourceTypeEnum.Ftp
                            NewStories = Await TextSource.GetNewStoriesAsync(Me, CheckForNewStoriesCts.Token)
                        Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed
                            NewStories = Await TextSource.GetNewStoriesAsync(Me, CheckForNewStoriesCts.Token)
                    End Select
                End If

                If Me.CheckForNewStoriesCts.IsCancellationRequested Then Exit Try

                Progress.MultiLineCaption = "Processing new Stories"

                Dim ProgressCount As Integer

                For Each NewStoryInfo In NewStories

                    If Me.CheckForNewStoriesCts.IsCancellationRequested Then Exit For

                    Try

                        ' Items that failed during retrieval are logged, using the inner
                        ' exception's message when there is one, and skipped. The Finally block
                        ' still advances the progress count for them.
                        If NewStoryInfo.ExceptionObject IsNot Nothing Then
                            ___BRDebug.AppendException2(NewStoryInfo.ExceptionObject)

                            Me.AddToLog(String.Format("Error retrieving Story '{0}': {1}", NewStoryInfo.UniqueReference, If(NewStoryInfo.ExceptionObject.InnerException?.Message, NewStoryInfo.ExceptionObject.Message)))

                            Continue For
                        End If

                        ' ProgressCount is zero-based at this point, so the first story shows as
                        ' "0 of N".
                        Me.Progress.MultiLineCaption = String.Format("Processing Stories ({0} of {1})", ProgressCount, NewStories.Count)

                        ' References already in the processed list are skipped, so a story seen in
                        ' an earlier run is not imported twice.
                        If Me.Configuration.AlreadyProcessedStory(NewStoryInfo.UniqueReference) Then
                            Continue For
                        End If

                        ' The host is stripped from the link to get the remote path. The memory
                        ' stream must be rewound before reading, or ReadToEndAsync would read from
                        ' the end and return an empty string. A download failure is stored on the
                        ' item, and the item still goes on to ProcessStoryAsync.
                        If NewStoryInfo.Type = NewStoryInfo.NewStoryTypeEnum.StoryLink Then
                            Try
                                Using SourceStream As New MemoryStream
                                    Await _FtpClient.DownloadStream(SourceStream, NewStoryInfo.SourceItem.Replace(Me.FtpClient.Host, ""), , , Me.CheckForNewStoriesCts.Token)
                                    SourceStream.Seek(0, SeekOrigin.Begin)
                                    Using SourceReader As New StreamReader(SourceStream)
                                        NewStoryInfo.StoryText = Await SourceReader.ReadToEndAsync()
                                        NewStoryInfo.Type = NewStoryInfo.NewStoryTypeEnum.StoryText
                                    End Using
                                End Using
                            Catch ex As Exception
                                NewStoryInfo.ExceptionObject = ex
                            End Try

                            If Me.CheckForNewStoriesCts.IsCancellationRequested Then Exit For
                        End If

                        If Await Me.ProcessStoryAsync(NewStoryInfo) Then

                            StoryId = DateTime.UtcNow
                            StoryGuid = DirectCast(NewStoryInfo.StoryObject, StoryInfo).GUID
                            StoryReference = NewStoryInfo.StoryObject.Reference

                            Select Case Me.Configuration.TextConfigurationType
                                Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed

                                    ' For RSS sources, every feed whose SourceUri matches the
                                    ' story's source item gets the story reference as its
                                    ' LastValue. These values are saved further down.
                                    Dim RssSettings = DirectCast(Me.Configuration.TextConfiguration, TextSourceRss)
                                    For Each Feed In RssSettings.RssFeeds
                                        If Feed.SourceUri = NewStoryInfo.SourceItem Then
                                            Feed.LastValue = NewStoryInfo.StoryObject.Reference
                                        End If
                                    Next

                            End Select

                            'Mark source file as processed
                            Me.Configuration.AddStoryToProcessedList(NewStoryInfo.UniqueReference)

                            ' Deletion happens only after the reference has been marked as
                            ' processed.
                            If Me.Configuration.TextConfiguration.DeleteAfterImport Then
                                Await TextSource.DeleteSourceItemAsync(NewStoryInfo.SourceItem)
                            End If

                        End If

                    Catch ex As Exception
                        Me.AddToLog(String.Format("Error processing Story '{0}': {1}", NewStoryInfo.UniqueReference, ex.Message))
                    Finally
                        ' VB's / operator gives a floating-point result, so with 4 stories,
                        ' finishing the third sets progress to 3 / 4 * 100 = 75. An empty list
                        ' never enters the loop, so there is no division by zero.
                        ProgressCount += 1
                        Me.Progress.CurrentActionProgress = (ProgressCount / NewStories.Count) * 100
                    End Try

                Next

                ' A cancelled run skips the audio check and the RSS persistence.
                If Me.CheckForNewStoriesCts.Token.IsCancellationRequested Then Exit Try

                If Me.Configuration.AudioConfigurationType = NewsSourceAudioBase.AudioSourceTypeEnum.AudioFiles Then
                    ___BRDebug.Append2(DebugMode.News, "Checking for audio files...")
                    Await Me.GetNewAudioFilesAsync()
                End If

                ' The inner Select repeats this test, so the list is always filled from the RSS
                ' feeds before it is written.
                If Me.Configuration.TextConfigurationType = NewsSourceTextBase.TextSourceTypeEnum.RssFeed Then
                    'Update all Twitter last status values
                    Dim Sources As New List(Of TwitterRssInfo)
                    Select Case Me.Configuration.TextConfigurationType
                        Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed
                            Dim TextSettings = DirectCast(Me.Configuration.TextConfiguration, TextSourceRss)
                            Sources.AddRange(TextSettings.RssFeeds)
                    End Select
                    Await Me.NewsDatabase.WriteTwitterRssLastUpdatesAsync(Sources)
                End If

            Catch ex As OperationCanceledException

                'Nothing to do

            Catch ex As Exception
                Me.AddToLog(String.Format("An error occurred checking for new stories: {0}", ex.Message))
            End Try

            ' This runs after success, error or cancellation alike. The Finally block clears the
            ' flag and signals the stop event even if temp-file deletion or the database write
            ' throws, and that exception then propagates to the caller.
            Try
                Me.DeleteTempFiles()

                Me.LastCheckedDateUtc = Date.UtcNow

                ' The story values may all be Nothing here if no story succeeded in this run.
                Await Me.NewsDatabase.WriteNewsSourceLastCheckedAsync(Me, StoryId, StoryReference, StoryGuid, True)
            Finally
                Me.CheckingInProgress = False
                ___BRDebug.ExitMethod2(DebugMode.News)

                Me._CanStopEvent.Set()
            End Try

            Return True

        End Function
#End Region

#End Region

    End Class

End Namespace
