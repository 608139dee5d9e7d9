' Builds and saves one news Story from a captured item, which is either a ready Story object or
' raw text to be parsed. The story is filled from a NewsML document or from configured plain-text
' fields, then routed to a category and priority and given text overrides. If configured, audio is
' then linked, either by downloading and importing the files named in the story or by finding an
' existing media item by a constructed title. Missing author, category and priority are then
' filled with defaults and the story is written to the news database. After the write, attachments
' get the new story reference and images are downloaded and added. Priority 2 and 3 stories raise
' notifications, and cancellation is checked at several points before and after the write.
Imports FluentFTP
Imports HtmlAgilityPack
Imports System.ComponentModel

Imports GaldeLio.Common6.LoggableExceptionStuff
Imports GaldeLio.Common6.TraceStuff
Imports GaldeLio.Common6.WebServices
Imports GaldeLio.Common6.WebServices.RestApi
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing
Imports GaldeLio.MyriadNewsDatabaseCore6.Stories


Namespace MyriadNewsDatabaseCore6.Sources
Partial Public Class NewsSource
    Implements INotifyPropertyChanged, IDisposable, IProgress(Of FtpProgress)

#Region "Capture Content Events"


#Region "Story handling"

    ''' <summary>
    ''' Returns True only once WriteStoryAsync has succeeded, and the flag is never reset, so an
    ''' exception thrown later while adding images or raising notifications is logged but still
    ''' returns True. A Nothing input, a missing story, a discarded undersized story, cancellation
    ''' before the write or a failed write all return False.
    ''' </summary>
    Friend Async Function ProcessStoryAsync(storyInfo As NewStoryInfo) As Task(Of Boolean)
        If storyInfo Is Nothing Then Return False
        Dim s As Story
        ' A new story is stored back on storyInfo.StoryObject so that the image step near the end
        ' adds images to this same object.
        If storyInfo.Type = NewStoryInfo.NewStoryTypeEnum.StoryObject Then
            s = storyInfo.StoryObject
        Else
            storyInfo.StoryObject = NewsDatabase.GetNewStory.Result
            s = storyInfo.StoryObject
        End If

        If s Is Nothing Then Return False

        ' Scratch buffer reused by several plain-text field cases below; each case overwrites it
        ' before reading it.
        Dim fieldText As String = ""

        Dim storyHasSucceeded As Boolean = False

        Try

            ' The LoadedFromSource flag is OR-ed in so existing flags are kept, although the
            ' NewsML custom-field branch later replaces Flags wholesale.
            s.SourceReference = CStr(Reference)
            s.ExternalReference = storyInfo.ExternalReference
            s.Flags = s.Flags Or Story.StoryFlagsEnum.LoadedFromSource

            Select Case Configuration.TextConfigurationType

                ' RSS sources fill no content here; the story goes on to audio, defaults and the
                ' write with only its references set, and CropAndNormaliseFonts is not called for
                ' it.
                Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed


                Case Else

                    If Configuration.TextFormat = TextSourceFormatEnum.NewsML Then

                        'NewsML input file
                        Dim theNewsMLDocuments As New NewsMLItemCollection
                        ' Exit Try on an empty collection returns False without adding the item to
                        ' the processed list, unlike the size discard below.
                        theNewsMLDocuments.AddFromString(storyInfo.StoryText, storyInfo.SourceItem)

                        If theNewsMLDocuments.Count = 0 Then Exit Try

                        ' Only the first parsed document is used; any further documents in the
                        ' same text are ignored.
                        Dim newsML As NewsMLItem = theNewsMLDocuments(0)
                        s.Body = newsML.Body

                        'Stories < X characters in length are to be discarded
                        If Configuration.MinimumStorySize > 0 AndAlso s.Body.Length < Configuration.MinimumStorySize Then

                            ' A MinimumStorySize of 0 turns the check off; with a minimum of 200,
                            ' a 150-character body is discarded. Title is not yet copied from the
                            ' NewsML here, so a new story logs its external reference instead.
                            If String.IsNullOrWhiteSpace(s.Title) Then
                                AddToLog($"Discarding Story '{s.ExternalReference}' as its length of {s.Body.Length} characters is below the configured minimum length of {Configuration.MinimumStorySize} characters.")
                            Else
                                AddToLog($"Discarding Story '{s.Title}' as its length of {s.Body.Length} characters is below the configured minimum length of {Configuration.MinimumStorySize} characters.")
                            End If

                            'Mark Story as 'Seen' so that we don't keep trying to generate an ever-growing list of undersized Stories...
                            Configuration.AddStoryToProcessedList(storyInfo.UniqueReference)
                            ' Leaves the whole Try, so the story is not saved and False is
                            ' returned.
                            Exit Try

                        End If

                        ' These fields are copied only after the size check has passed.
                        s.Title = newsML.Title
                        s.Author = newsML.Author
                        s.Outcue = newsML.OutWords
                        s.CreatedDateUtc = newsML.CreateDateUtc

                        ' The main category is followed by all keywords as candidates, e.g.
                        ' category "POL" with keywords "UK" and "VOTE" gives a three-item list.
                        Dim theCategories As New List(Of String)
                        theCategories.Add(newsML.Category)
                        theCategories.AddRange(newsML.Keywords)
                        DoCategoryRouting(s, theCategories)

                        ' Routing runs before DoTextOverrides, so overrides see, and can change,
                        ' the routed values.
                        DoPriorityRouting(s, newsML.PriorityText)

                        'And anything else that may match...
                        DoTextOverrides(s)

                        'Stuff from the P3 Archive..
                        If newsML.HasPSquaredCustomFields Then

                            ' A GUID that will not parse is replaced by a fresh one, so the story
                            ' always has some GUID.
                            If Not Guid.TryParse(newsML.Guid, s.GUID) Then

                                s.GUID = Guid.NewGuid

                            End If
                            ' Val reads only the leading number, e.g. "12abc" gives "12", and text
                            ' with no leading digits gives "0".
                            s.SourceReference = CStr(Val(Reference))

                            ' Non-numeric values become 0; a priority of 0 is later replaced by
                            ' the default priority. Assigning Flags drops the LoadedFromSource
                            ' flag set above unless the NewsML value includes it.
                            s.Priority = CInt(Val(newsML.Priority))
                            s.HasHighlightWords = CBool(Val(newsML.HasHighlightWords))

                            s.Flags = CInt(Val(newsML.Flags))

                            s.HyperLink = newsML.Hyperlink
                            s.BodyShort = newsML.BodyShort
                            s.WebTitle = newsML.WebTitle
                            s.WebSubTitle = newsML.WebSubTitle
                            s.WebBody = newsML.WebBody
                            s.WebBodyShort = newsML.WebBodyShort
                            s.DabBody = newsML.DabBody
                            s.Cut = newsML.Cut
                            s.OriginalAudioFile = newsML.OriginalAudioFile

                            s.ExternalReference = newsML.ExternalReference
                            s.Notes = newsML.Notes
                            ' If any of these dates has no value, .Value throws; the outer Catch
                            ' logs it and the story is not saved.
                            s.StartDateUtc = newsML.StartDateUtc.Value
                            s.EndDateUtc = newsML.EndDateUtc.Value
                            s.DeleteDateUtc = newsML.DeleteDateUtc.Value

                        End If

                        'Audio Files
                        If newsML.AudioFiles.Any Then

                            ' Only files with an allowed audio extension are kept; the unique
                            ' reference is the document's XmlDate, a colon and the bare file name,
                            ' e.g. "...:bulletin.mp3".
                            For Each rf As RemoteAttachment In newsML.AudioFiles
                                If Configuration.AudioConfiguration.IsAllowedAudioExtension(System.IO.Path.GetExtension(rf.RemoteLocation)) Then
                                    Dim audioFileItem As New RemoteAttachment
                                    audioFileItem.RemoteLocation = GetFullItemPath(Configuration.BasePath, Configuration.AudioConfiguration.SubPath, rf.RemoteLocation)
                                    audioFileItem.UniqueReference = $"{newsML.XmlDate}:{System.IO.Path.GetFileName(rf.RemoteLocation)}"
                                    storyInfo.AudioFiles.Add(audioFileItem)
                                End If
                            Next 'foreach audio file
                        End If 'has audio files

                        'Image Files
                        If newsML.ImageFiles.Any Then

                            ' Images are not filtered by extension and are resolved under the text
                            ' sub-path, not the audio one.
                            For Each rf As RemoteAttachment In newsML.ImageFiles
                                Dim imageFileItem As New RemoteAttachment
                                imageFileItem.RemoteLocation = GetFullItemPath(Configuration.BasePath, Configuration.TextConfiguration.SubPath, rf.RemoteLocation)
                                imageFileItem.UniqueReference = $"{newsML.XmlDate}:{System.IO.Path.GetFileName(rf.RemoteLocation)}"
                                storyInfo.Attachments.Add(imageFileItem)
                            Next 'foreach Image file
                        End If 'has Image files

                    ElseIf Configuration.TextFormat = TextSourceFormatEnum.Plain Then

                        ' Default creation time, which a successfully parsed Time field replaces.
                        s.CreatedDateUtc = Date.UtcNow

                        ' Fields are handled in configured order, and Nothing entries are skipped.
                        ' Order matters: OutCue is read only if Cut came earlier, and the size
                        ' check under Title sees the body only as far as it has been filled when
                        ' Title is reached.
                        For Each f As TextFieldItem In Configuration.TextConfiguration.TextFields.Where(Function(t) t IsNot Nothing)

                            Select Case f.Type

                                Case TextFieldMemberEnum.Title

                                    ' Passing the current title as the default keeps it when the
                                    ' field yields nothing.
                                    s.Title = f.Field.GetField(storyInfo.StoryText, s.Title).Trim

                                    'Stories < X characters in length are to be discarded
                                    If Configuration.MinimumStorySize > 0 AndAlso s.Body.Length < Configuration.MinimumStorySize Then

                                        ' Same discard rule as the NewsML branch; an empty title
                                        ' falls back to the external reference in the log.
                                        If String.IsNullOrWhiteSpace(s.Title) Then
                                            AddToLog($"Discarding Story '{s.ExternalReference}' as its length of {s.Body.Length} characters is below the configured minimum length of {Configuration.MinimumStorySize} characters.")
                                        Else
                                            AddToLog($"Discarding Story '{s.Title}' as its length of {s.Body.Length} characters is below the configured minimum length of {Configuration.MinimumStorySize} characters.")
                                        End If

                                        'Mark Story as 'Seen' so that we don't keep trying to generate an ever-growing list of undersized Stories...
                                        Configuration.AddStoryToProcessedList(storyInfo.UniqueReference)
                                        ' Exit Try also leaves the field loop, so no later fields
                                        ' are read and nothing is saved.
                                        Exit Try

                                    End If

                                Case TextFieldMemberEnum.CategoryCode

                                    ' In VB, comparing with > "" is True for any non-empty string
                                    ' and False for Nothing or "".
                                    fieldText = f.Field.GetField(storyInfo.StoryText, "")
                                    If fieldText > "" Then

                                        ' A single category code is routed as a one-item list.
                                        DoCategoryRouting(s, New String() {fieldText}.ToList)
                                    End If

                                Case TextFieldMemberEnum.PriorityCode

                                    fieldText = f.Field.GetField(storyInfo.StoryText, "")
                                    If fieldText > "" Then

                                        DoPriorityRouting(s, fieldText)
                                    End If

                                Case TextFieldMemberEnum.Author

                                    s.Author = f.Field.GetField(storyInfo.StoryText, s.Author).Trim

                                ' Cut must be handled before OutCue, because the OutCue case
                                ' checks it.
                                Case TextFieldMemberEnum.Cut

                                    s.Cut = f.Field.GetField(storyInfo.StoryText, s.Cut).Trim

                                Case TextFieldMemberEnum.OutCue

                                    ' Without a cut, any out-cue field is ignored.
                                    If s.Cut > "" Then
                                        s.Outcue = f.Field.GetField(storyInfo.StoryText, s.Outcue).Trim
                                    End If

                                Case TextFieldMemberEnum.MediaId

                                    'First see if we have an existing MediaId

                                    fieldText = f.Field.GetField(storyInfo.StoryText, "").Trim
                                    ' Val turns "1234 " into 1234 and "abc" into 0; only positive
                                    ' ids are looked up, and CInt rounds a fractional value, e.g.
                                    ' 12.7 becomes 13.
                                    Dim mediaIdValue As Double = Val(fieldText)
                                    Dim foundMedia As MediaItem

                                    If mediaIdValue > 0 Then
                                        'x restricted to a read-only operation - as it was, we were getting multiple records back and just using the first, so aside from being a waste of resources, if the user had modified the record then all the changes would be lost on the next import...
                                        foundMedia = NewsDatabase.MyriadDatabase.Media.ReadEntireItem(CInt(mediaIdValue), True)

                                        ' An id with no matching media item is skipped silently.
                                        If foundMedia IsNot Nothing Then
                                            s.MediaAttachments.Add(New MyriadDatabaseCore6.News.Stories.StoryMediaAttachment With {.MediaId = foundMedia.MediaId})
                                        End If

                                    End If

                                Case TextFieldMemberEnum.AudioFile

                                    ' The text is stripped of CR, LF and both quote characters,
                                    ' e.g. "'clip.wav'" plus a line break becomes clip.wav. It is
                                    ' then checked again, because stripping can leave it empty.
                                    fieldText = f.Field.GetField(storyInfo.StoryText, s.OriginalAudioFile)
                                    If fieldText > "" Then

                                        fieldText = fieldText.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

                                        If fieldText > "" Then
                                            s.OriginalAudioFile = fieldText.Trim
                                            Dim audioFileItem As New RemoteAttachment
                                            audioFileItem.RemoteLocation = GetFullItemPath(Configuration.BasePath, Configuration.AudioConfiguration.SubPath, s.OriginalAudioFile)
                                            ' Unlike NewsML audio, this attachment gets no
                                            ' UniqueReference, and no extension check is made
                                            ' here.
                                            storyInfo.AudioFiles.Add(audioFileItem)
                                        End If

                                    End If 'If we have an audio file string

                                Case TextFieldMemberEnum.Time

                                    'Get the raw field
                                    fieldText = f.Field.GetField(storyInfo.StoryText, "")

                                    'Trim off any trailing characters - the TimeSpan.Parse will fail if there are trailing characters
                                    For ctr As Integer = Len(fieldText) To 1 Step -1
                                        ' Scans back from the end and cuts after the last
                                        ' character that is not one of . , : - @, so "10:30."
                                        ' becomes "10:30". A string made only of those characters
                                        ' is left unchanged.
                                        Dim z As String = Mid(fieldText, ctr, 1)
                                        If z <> "." AndAlso z <> "," AndAlso z <> ":" AndAlso z <> "-" AndAlso z <> "@" Then
                                            fieldText = Left(fieldText, ctr)
                                            Exit For
                                        End If
                                    Next

                                    Dim ts As TimeSpan
                                    ' A time that fails to parse leaves ts at zero and is
                                    ' otherwise ignored.
                                    Try
                                        ts = TimeSpan.Parse(fieldText)
                                    Catch ex As Exception
                                    End Try

                                    'What date have we got (if any)???
                                    Dim dTextField As TextFieldItem = Configuration.TextConfiguration.TextFields.Where(Function(tf) tf IsNot Nothing AndAlso tf.Type = TextFieldMemberEnum.Date).FirstOrDefault
                                    ' With a Date field, fieldText is replaced by the date text,
                                    ' trimmed the same way, and the parsed time is kept as an
                                    ' offset. Without one, fieldText still holds the time text for
                                    ' the date parse below.
                                    If dTextField IsNot Nothing Then

                                        fieldText = dTextField.Field.GetField(storyInfo.StoryText, "")

                                        'Trim off any trailing characters - the Format.Date will fail if there are trailing characters
                                        For ctr As Integer = Len(fieldText) To 1 Step -1
                                            Dim z As String = Mid(fieldText, ctr, 1)
                                            If z <> "." AndAlso z <> "," AndAlso z <> ":" AndAlso z <> "-" AndAlso z <> "@" Then
                                                fieldText = Left(fieldText, ctr)
                                                Exit For
                                            End If
                                        Next


                                    Else
                                        'No date field, so the time string itself is parsed below and already holds the time
                                        ts = TimeSpan.Zero
                                    End If

                                    Dim d As Date

                                    ' The text is read in the current culture and taken as local
                                    ' time, then converted to UTC, and only then is the time
                                    ' offset added. A date read as local midnight plus a time of
                                    ' 10:30 gives midnight's UTC value plus 10:30. If parsing
                                    ' fails, CreatedDateUtc stays at the time of capture.
                                    If Date.TryParse(fieldText, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.AllowInnerWhite Or Globalization.DateTimeStyles.AllowLeadingWhite Or Globalization.DateTimeStyles.AllowTrailingWhite Or Globalization.DateTimeStyles.AssumeLocal, d) Then

                                        s.CreatedDateUtc = d.ToUniversalTime
                                        s.CreatedDateUtc += ts

                                    End If



                                ' Runs for every field type not handled above, and finds the Body
                                ' and Header fields itself whichever field f is, so the body is
                                ' recomputed each time such a field is reached.
                                Case Else
                                    'Body and/or Header
                                    Dim bodyTextField As TextFieldItem = Configuration.TextConfiguration.TextFields.Where(Function(tf) tf IsNot Nothing AndAlso tf.Type = TextFieldMemberEnum.Body).FirstOrDefault
                                    If bodyTextField IsNot Nothing AndAlso bodyTextField.Field.HasSettings Then
                                        'We can have a body field at position 0
                                        s.Body = bodyTextField.Field.GetField(storyInfo.StoryText, s.Body).Trim
                                    Else
                                        'No (useful) body field set, so just use everything below the Headers (if any)
                                        Dim headerTextField As TextFieldItem = Configuration.TextConfiguration.TextFields.Where(Function(tf) tf IsNot Nothing AndAlso tf.Type = TextFieldMemberEnum.Header).FirstOrDefault
                                        ' GetField is called in the condition before Mid uses
                                        ' LastEndPosition, and AndAlso keeps that order. The body
                                        ' is then everything after the header, e.g. a header
                                        ' ending at position 120 gives a body from character 121.
                                        If headerTextField IsNot Nothing AndAlso headerTextField.Field.HasSettings AndAlso headerTextField.Field.GetField(storyInfo.StoryText, "") > "" Then

                                            s.Body = Mid(storyInfo.StoryText, CInt(headerTextField.Field.LastEndPosition + 1)).Trim

                                        End If

                                    End If

                            End Select

                        Next

                    End If


                    ' Checked after parsing, so a cancelled source stops before any audio work or
                    ' save and returns False.
                    If CheckForNewStoriesCts.IsCancellationRequested Then

                        Exit Try

                    Else
                        CropAndNormaliseFonts(s)
                    End If

            End Select

            If Configuration.AutoAssignAudio Then
                'first we check the story links - basically the audio filenames listed in the story...
                If Configuration.AudioConfigurationType = NewsSourceAudioBase.AudioSourceTypeEnum.FromStoryLinks Then

                    'This code moves all the Story Links into the TransferInfo.AudioFiles for downloading

                    For Each af As RemoteAttachment In storyInfo.AudioFiles

                        ' Up to three download attempts with a 5-second wait after each of the
                        ' first two failures, so a missing file costs about 10 seconds before it
                        ' is logged and skipped.
                        Dim counter As Integer = 0
                        Do

                            Await DownloadAudioFileAsync(af)

                            ' Success is judged only by the local temp file existing after the
                            ' download attempt.
                            If Not IO.File.Exists(af.LocalTempLocation) Then
                                counter += 1
                                If counter = 3 Then
                                    AddToLog($"Audio file {System.IO.Path.GetFileName(af.RemoteLocation)} not found")
                                    Exit Do
                                End If

                                Progress.CurrentActionCaption = $"Waiting for audio {System.IO.Path.GetFileName(af.RemoteLocation)}..."
                                Await Task.Delay(5000)

                            Else
                                'We've downloaded the audio!!!

                                Await ImportAudioAsync(af, s)

                                ' Only an import that produced a positive MediaId links the audio
                                ' to the story.
                                If af.MediaId > 0 Then
                                    s.MediaAttachments.Add(New MyriadDatabaseCore6.News.Stories.StoryMediaAttachment With {.MediaId = af.MediaId, .StoryReference = s.Reference})
                                End If

                                Exit Do

                            End If

                        Loop

                    Next


                ElseIf Configuration.AudioConfigurationType = NewsSourceAudioBase.AudioSourceTypeEnum.AudioFiles Then
                    'Grab the Original Audio File from the Absolute Path...
                    Dim theAudiofile As String = Nothing
                    ' Lower-cased so the search title is built consistently. The fallback uses the
                    ' external reference's file name without its extension, e.g.
                    ' "feed/Story42.xml" gives "story42".
                    If s.OriginalAudioFile > "" Then theAudiofile = s.OriginalAudioFile.ToLower

                    If String.IsNullOrWhiteSpace(theAudiofile) Then
                        'If that didn't get us anything, use the storyInfo.ExternalReference
                        theAudiofile = IO.Path.GetFileNameWithoutExtension(storyInfo.ExternalReference).ToLower
                    End If

                    ' Both GoTo jumps skip only the media search and go on to the defaults and the
                    ' write.
                    If String.IsNullOrWhiteSpace(theAudiofile) Then GoTo SkipAutoGenerateAudio
                    s.OriginalAudioFile = theAudiofile

                    ' Requires a positive start and an end not below it; the range is only checked
                    ' here and not used in the search.
                    Dim firstId As Integer = MediaRangeStartId
                    Dim lastId As Integer = MediaRangeEndId
                    If firstId <= 0 OrElse lastId < firstId Then GoTo SkipAutoGenerateAudio

                    Dim searchParams As New MyriadDatabaseCore6.SearchMediaParams
                    searchParams.AdvancedMode = True
                    ' For a Reference of 3 and audio name "story42" the title searched is
                    ' "NewsCapture|3|story42". Only the first match is attached, and a null result
                    ' at any step gives no match.
                    searchParams.ItemTitle = $"NewsCapture|{ToInvariantString(Reference)}|{theAudiofile}"

                    searchParams.SearchItemTitle = True

                    Dim mi As MyriadMediaEngineCore6.MediaItem = (Await NewsDatabase.MyriadDatabase.Media.SearchMediaAsync(searchParams))?.Items?.FirstOrDefault

                    If mi IsNot Nothing Then
                        s.MediaAttachments.Add(New GaldeLio.MyriadDatabaseCore6.News.Stories.StoryMediaAttachment With {.MediaId = mi.MediaId})
                    Else
                        ' No match is written only to the debug trace, not to the source log.
                        ___BRDebug.Append2(5, $"No Media Item found with ItemTitle of {searchParams.ItemTitle}")
                    End If

SkipAutoGenerateAudio:

                End If

            End If

            'Safety Checks
            If String.IsNullOrWhiteSpace(s.Author) Then
                ' Defaults applied after all parsing and routing, so they fill only what is still
                ' empty or non-positive.
                s.Author = Name
            End If

            If s.Category <= 0 Then s.Category = Configuration.DefaultStoryCategory

            If s.Priority <= 0 Then s.Priority = Configuration.DefaultStoryPriority

            ' Last cancellation check before the write; cancelling here saves nothing.
            If CheckForNewStoriesCts.IsCancellationRequested Then Exit Try

            ' A non-empty FailOrExceptionMessage means the write failed; otherwise rv.Result is
            ' the new story reference used below.
            Dim rv As IntegerResult = Await NewsDatabase.WriteStoryAsync(s, True)
            If rv.FailOrExceptionMessage > "" Then

                AddToLog($"Failed to save Story '{s.Title}': {rv.FailOrExceptionMessage}")
                Exit Try

            End If

            ' Set straight after the write, so everything after this point can fail without
            ' changing the returned value.
            storyHasSucceeded = True
            CapturedStoryCount = Threading.Interlocked.Increment(CapturedStoryCount)

            'Assign the Story Reference to the RemoteAttachment now we have it...
            For Each rf As RemoteAttachment In storyInfo.AudioFiles
                ' Audio attachments learn which saved story they belong to.
                rf.StoryReference = rv.Result
            Next

            If storyInfo.Attachments IsNot Nothing AndAlso storyInfo.Attachments.Any Then

                ' When limited, only the first MaxImages attachments are kept, e.g. 5 attachments
                ' with a limit of 3 keep the first 3.
                If NewsDatabase.DatabaseSettings.RestrictMaxImages Then
                    If storyInfo.Attachments IsNot Nothing AndAlso storyInfo.Attachments.Count > NewsDatabase.DatabaseSettings.MaxImages Then

                        storyInfo.Attachments = storyInfo.Attachments.Take(NewsDatabase.DatabaseSettings.MaxImages).ToList

                    End If

                End If

                'Assign the Story Reference to the RemoteAttachment now we have it...
                For Each rf As RemoteAttachment In storyInfo.Attachments
                    rf.StoryReference = rv.Result
                Next

            End If

            ' The story is already saved, so cancelling here skips images, logging and
            ' notifications but still returns True.
            If CheckForNewStoriesCts.IsCancellationRequested Then Exit Try

            'Handle attached files
            If storyInfo.Attachments.Any Then

                'Download
                Await DownloadStoryAttachmentFilesAsync(storyInfo)

v6RemoteAttachmentLoop:
                ' Images are added from their downloaded temp files to storyInfo.StoryObject,
                ' which is the same object as s.
                For Each ra In storyInfo.Attachments
                    Await AddImageToStoryAsync(ra.LocalTempLocation, storyInfo.StoryObject)
                Next

            End If 'If ra.Count > 0

Exit2:

            ' CRLF is first reduced to LF so that a Windows line break becomes a single space,
            ' e.g. "A" CRLF "B" gives "A B".
            Dim sn As String = s.Title.Replace(vbCrLf, vbLf).Replace(vbLf, " ")
            AddToLog(sn)

            LastCapturedStoryTitle = $"({ToFixedFormat(RoundUpToSecond(s.LastModifiedDateLocal.Value), DateFormatEnum.dfHHMM)}): {sn}"
            LastSuccessfulImportStoryId = s.Reference

            ' Priority 2 raises an Important Story notification and priority 3 a Flash Story one;
            ' any other priority raises none.
            Select Case s.Priority

                Case 2

                    'Important

                    Dim importantStoryPars As NotificationParams = GaldeLio.MyriadDatabaseCore6.Notifications.Manager.GetNotificationParams(NotificationTypeEnum.Ntf400101ImportantStory, {s.Title})

                    importantStoryPars.Title = $"Important Story: '{s.Title}'"

                    ' If HTML-to-text conversion throws, the raw body is sent instead, so the
                    ' notification always has text.
                    Try
                        importantStoryPars.LongText = _HtmlHelper.HtmlToText(s.Body)
                    Catch ex As Exception
                        importantStoryPars.LongText = s.Body
                    End Try

                    ' The returned task is not awaited, so processing carries on without waiting
                    ' for the notification.
                    _NewsDatabase.MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.Ntf400101ImportantStory, Nothing, importantStoryPars)

                Case 3

                    'Flash

                    Dim flashStoryPars As NotificationParams = GaldeLio.MyriadDatabaseCore6.Notifications.Manager.GetNotificationParams(NotificationTypeEnum.Ntf400102FlashStory, {s.Title})

                    flashStoryPars.Title = $"Flash Story: '{s.Title}'"
                    Try
                        flashStoryPars.LongText = _HtmlHelper.HtmlToText(s.Body)
                    Catch ex As Exception
                        flashStoryPars.LongText = s.Body
                    End Try

                    _NewsDatabase.MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.Ntf400102FlashStory, Nothing, flashStoryPars)

            End Select

        Catch ex As Exception
            ' The returned value may already be True if the exception came after the write
            ' succeeded.
            AddToLog($"Failed to save Story '{s.Title}': {ex.Message}")

        Finally

            ' Runs on every exit path, including each Exit Try above.
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")

        End Try

        Return storyHasSucceeded

    End Function


#End Region

#End Region

End Class

End Namespace
