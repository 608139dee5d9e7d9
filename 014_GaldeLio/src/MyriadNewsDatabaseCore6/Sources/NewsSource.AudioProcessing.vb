' Imports captured news audio into the Myriad media database and, when configured, links it to a
' matching story. ProcessAudioAsync claims the next record media ID, imports the local temp file
' as MP3 with forced reference, title and news category, then saves the item's title, type and
' category. With auto-assign on, it finds the story by its stored reference or by the source and
' remote filename, and adds a media attachment. Success marks the file as processed and returns
' the new media ID; any failure logs and returns 0.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Configuration
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports FluentFTP
Imports HtmlAgilityPack
Imports Newtonsoft.Json

Namespace MyriadNewsDatabaseCore6.Sources
    Partial Public Class NewsSource
        Implements INotifyPropertyChanged
        Implements IDisposable
        Implements IProgress(Of FtpProgress)

#Region "Audio Processing"

        ''' <summary>
        ''' Returns the new media ID, or 0 (the Integer value of Nothing) when the temp file is
        ''' missing, the import fails or an exception is caught.
        ''' </summary>
        Friend Async Function ProcessAudioAsync(audioFile As RemoteAttachment) As Task(Of Integer)
            Const dmx As String = ""
            ___BRDebug.EnterMethod2(DebugMode.Warning, dmx, "ProcessAudioAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Capture\Sources\NewsSource.vb", 1918)
            Dim story As GaldeLio.MyriadDatabaseCore6.News.Stories.Story = Nothing
            Try
                ' Stops early when the temp file is missing, so nothing is claimed, imported or
                ' marked processed.
                If Not New FileInfo(audioFile.LocalTempLocation).Exists Then
                    ___BRDebug.Append2(___BRDebug.DebugMode, $"Audio temp file {audioFile.LocalTempLocation} not found")
                    Return Nothing
                End If
                Progress.MultiLineCaption = "Processing Audio..."
                Dim remoteFilename = IO.Path.GetFileName(audioFile.RemoteLocation)
                Dim remoteFileTitle = IO.Path.GetFileNameWithoutExtension(remoteFilename)

                ' Takes the next record media ID before importing, then clears the configured
                ' number of media items from the ID after it onward.
                audioFile.MediaId = Await GetNextRecordMediaIdAsync()
                Await AutoEraseMediaAsync(audioFile.MediaId + 1, Configuration.ClearMediaCount)
                Dim impParams As New ImportMediaFileParams
                With impParams
                    .Progress = Progress
                    .Flags = ImportMediaFileParams.ImportFlags.ForceImportToMp3 Or ImportMediaFileParams.ImportFlags.SkipReadingExistingItemDetailsInfo
                    If NewsDatabase.MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then .Flags = .Flags Or ImportMediaFileParams.ImportFlags.SetAudioOutcuesToTop
                    .Settings.ForceGenerateRemotePreviews = Configuration.CreateRemotePreview
                    ' The external reference and forced title combine the source reference and the
                    ' remote name without extension, e.g. source 12 and "news/bulletin.mp3" give
                    ' "NewsCapture|12|bulletin".
                    .Settings.ForceExternalReference = $"NewsCapture|{Reference.ToInvariantString}|{remoteFileTitle}"
                    .Settings.ForceItemTitle = .Settings.ForceExternalReference
                    Progress.MultiLineCaption = $"Importing {remoteFilename}..."
                    ' Only stations with at least one News attribute are checked, and each one
                    ' whose News attribute number matches the default audio category adds that
                    ' attribute as forced, replacing the source file's own attributes.
                    For Each sa In NewsDatabase.MyriadDatabase.StationsAttributes.
                        Where(Function(v) v.Value.Any(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.News))
                        Dim foundAttr = sa.Value.
                        Where(Function(v) v.AttributeType = AttributeTypeInfo.AttributesTypeEnum.News AndAlso v.AttributeNumber.Equals(Configuration.DefaultAudioCategory)).
                        FirstOrDefault
                        If foundAttr IsNot Nothing Then
                            .Settings.AddForceAttribute(foundAttr)
                            .Settings.IgnoreSourceItemAttributes = True
                        Else
                            ___BRDebug.Append2(___BRDebug.DebugMode, $"Could not find Default Audio Category with reference {Configuration.DefaultAudioCategory} in Myriad database")
                        End If
                    Next
                End With
                'This also processes the audio
                Dim newItem = Await NewsDatabase.MyriadDatabase.Media.ImportMediaFileAsync(audioFile.MediaId, audioFile.LocalTempLocation, impParams, True)
                ' Runs through the dispatch service whether or not the import succeeded.
                DispatchService.Invoke(Sub() NewsDatabase_AudioImportProcess())
                If newItem.Success = False Then
                    AddToLog($"Failed to import audio file into Media Item {audioFile.MediaId.ToInvariantString}: {newItem.FailureReason}")
                    Return Nothing
                End If

                ' Increments the captured count only after a successful import.
                CapturedAudioCount = Threading.Interlocked.Increment(CapturedAudioCount)
                AddToLog($"Imported News Audio {remoteFilename} into Media {audioFile.MediaId.ToInvariantString}")
                ' Records the last used media ID only after a successful import, so failed imports
                ' do not advance it.
                Await UpdateLastRecordedMediaIdAsync(audioFile.MediaId)
                With newItem.MediaItem
                    If Configuration.AutoAssignAudio Then
                        ' A positive story reference on the attachment is used directly; otherwise
                        ' the story is matched by this source's reference and the remote filename.
                        If audioFile.StoryReference > 0 Then
                            story = (Await NewsDatabase.ReadStoryAsync(audioFile.StoryReference)).Result
                        Else
                            story = (Await NewsDatabase.ReadStoryFromOriginalAudioFileAsync(Reference, remoteFilename)).Result
                        End If
                        If story IsNot Nothing Then
                            ___BRDebug.Append2(___BRDebug.DebugMode, $"Found Story ID {story.Reference} - '{story.Title}' for media file '{audioFile.RemoteLocation}'")
                            .ItemTitle = story.Title
                            ' Adds the configured prefix once, e.g. prefix "NEWS: " and title
                            ' "Flood" give "NEWS: Flood"; a title already starting with the prefix
                            ' is left alone, and a changed title resets ItemTitleId to 0.
                            If Not String.IsNullOrWhiteSpace(Me.Configuration.AudioConfiguration.ModMediaItemTitle.RawPrefix) AndAlso Not .ItemTitle.StartsWith(Me.Configuration.AudioConfiguration.ModMediaItemTitle.RawPrefix) Then
                                .ItemTitle = Me.Configuration.AudioConfiguration.ModMediaItemTitle.RawPrefix & .ItemTitle
                                .ItemTitleId = 0
                            End If
                            audioFile.StoryReference = story.Reference
                        Else
                            ___BRDebug.Append2(___BRDebug.DebugMode, $"Could not find existing Story for media file '{audioFile.RemoteLocation}'")
                        End If
                    End If
                    .OriginalMediaLocation = audioFile.RemoteLocation
                    .ItemType = MediaItemTypes.RadioAudio Or MediaItemTypes.News
                    .SetFirstAttribute(-1, AttributeTypeInfo.AttributesTypeEnum.News, Configuration.DefaultAudioCategory)
                    ' A failed write is logged, but the story link and processed-list steps still
                    ' run.
                    If Not NewsDatabase.MyriadDatabase.Media.WriteItem(newItem.MediaItem, MediaItemAdditionalInfoEnum.All, WriteMediaItemFlags.ItemIntegrityIgnore) Then
                        AddToLog($"Failed to save Media Item {audioFile.MediaId}: Unknown")
                    End If
                    'Add audio to story
                    If Configuration.AutoAssignAudio AndAlso story IsNot Nothing Then
                        Dim stChanged As Boolean
                        ' Looks for an attachment with this media ID so repeated processing does
                        ' not add a duplicate to the story.
                        Dim att = story.MediaAttachments.
                        Where(Function(v) v.MediaId = .MediaId).
                        FirstOrDefault
                        If att Is Nothing Then
                            story.MediaAttachments.Add(New StoryMediaAttachment With {.MediaId = newItem.MediaItem.MediaId, .StoryReference = story.Reference})
                            stChanged = True
                        End If
                        ' When no attachment was added, att is the existing match, so its media ID
                        ' can be logged.
                        If Not stChanged Then
                            ___BRDebug.Append2(DebugMode.Warning, $"Found existing media attachment on Story {story.Reference} : {story.Title} (Media ID {att.MediaId}")
                        Else
                            ' A failure while writing the story is logged here and does not stop
                            ' the media ID from being returned.
                            Try 'In separate try block so any further errors don't affect the previous result
                                Dim swr = Await NewsDatabase.WriteStoryAsync(story, True)
                                If String.IsNullOrWhiteSpace(swr.FailOrExceptionMessage) Then
                                    AddToLog($"Added Media Item {audioFile.MediaId} to Story: {story.Title}")
                                Else
                                    AddToLog($"Failed to add Media Item {audioFile.MediaId.ToInvariantString} to Story: '{story.Title}': {swr.FailOrExceptionMessage}")
                                End If
                            Catch ex As Exception
                                AddToLog($"Failed to add Media Item {audioFile.MediaId.ToInvariantString} to Story: '{story.Title}': {ex.Message}")
                            End Try
                        End If
                    End If
                End With

                ' Marks the file as processed only on this path, so files that fail earlier are
                ' not recorded as processed.
                Configuration.AddAudioToProcessedList(audioFile.UniqueReference)

                Return newItem.MediaItem.MediaId
            Catch ex As Exception
                AddToLog($"Failed to import audio file '{audioFile.LocalTempLocation}': {ex.Message}")
                ' Any exception in the import or item steps yields 0 after logging the temp file
                ' path.
                Return Nothing
            Finally
                ___BRDebug.ExitMethod2(DebugMode.Warning, dmx, "ProcessAudioAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Capture\Sources\NewsSource.vb", 2057)
            End Try
        End Function

#End Region

    End Class

End Namespace
