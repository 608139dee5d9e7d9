' Saves a news story to the Stories table, inserting it when it has no reference yet and updating
' it otherwise, then rewrites its StoriesAudio rows, records edit history and raises StoryWritten.
' Before any database work the story is normalised in place: dates and GUID are filled in, the
' title and body are checked for control characters, the body is parsed as HTML, and text fields
' are capped at 250 characters. All commands share one connection that is opened once and disposed
' at the end. The category is read before the update runs so that a category move can be logged
' afterwards. When requested, attached media items are retitled and given the story's plain text
' as a news note.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Collections.Generic
Imports GaldeLio.Common6.Enums
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadMediaEngineCore6
Imports HtmlAgilityPack
Imports System.Data.SqlTypes

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase
    Implements INewsSr6, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Raised once per successful save, after edit history is written, with the saved story
    ''' (carrying its final reference) as the event payload.
    ''' </summary>
    Public Event StoryWritten As StoryWrittenEventHandler

    ''' <summary>
    ''' Save story or create a new story
    ''' </summary>
    ''' <param name="story">Story to create or update</param>
    ''' <param name="updateMediaItems">Update the audio attachments with story title information</param>
    ''' <returns>Story reference</returns>
    Public Async Function WriteStoryAsync(story As MyriadDatabaseCore6.News.Stories.Story, updateMediaItems As Boolean) As Task(Of IntegerResult) Implements INewsDatabase.WriteStoryAsync
        ' Failures are reported through the returned IntegerResult only for a missing story;
        ' database exceptions propagate to the caller after the Finally block logs the exit.
        Const methodName As String = "WriteStoryAsync"
        'Returns the reference
        EnterMethod2(DebugMode.Main, "", methodName)
        ' A null story returns reference 0 with an ArgumentNullException inside the result instead
        ' of throwing, and skips the Try block, so the exit is logged here.
        If story Is Nothing Then
            ExitMethod2(DebugMode.Main, "No story object supplied", methodName)
            Return New IntegerResult(0, New ArgumentNullException(NameOf(story)))
        End If
        ' A reference of zero or below marks an unsaved story; this flag decides whether the new
        ' identity is read back and whether the category check and move entry run.
        Dim newRec As Boolean = story.Reference <= 0
        Dim storyText As String = ""
        Dim bodyText As String = ""
        'Set Created and Updated date if necessary
        If story.CreatedDateUtc Is Nothing Then
            ' A first save gives Created and LastModified the same instant; later saves only move
            ' LastModified forward.
            story.CreatedDateUtc = DateTime.UtcNow()
            story.LastModifiedDateUtc = story.CreatedDateUtc
        Else
            story.LastModifiedDateUtc = DateTime.UtcNow()
        End If
        ' Title control-character check only logs the first offending character with its 1-based
        ' position and hex code; the title itself is not changed.
        If String.IsNullOrWhiteSpace(story.Title) Then
            story.Title = "Untitled Story"
        Else
            'Validate Title
            Dim length = Len(story.Title)
            For n = 1 To length
                Select Case Asc(Mid$(story.Title, n, 1))
                    Case Is < 32
                        Append($"Invalid characters in Story Title at position {n} [Code 0x{Asc(Mid$(story.Title, n, 1)).ToString("X2")}]", DebugMode.Main, DebugIndent.None)
                        Exit For
                End Select
            Next
        End If
        'Generate GUID if necessary
        If story.Guid.Equals(Guid.Empty) Then
            story.Guid = Guid.NewGuid()
        End If
        ' This parsed document is also handed to every TrimHtmlElements call below, so it is
        ' created even when the body is empty.
        Dim storyHtml As New HtmlDocument()
        ' The VB string comparison treats Nothing as empty, so a null or empty body skips parsing
        ' and leaves bodyText and storyText empty.
        If story.Body > "" Then
            storyHtml.LoadHtml(story.Body)
            ' The serialised InnerHtml replaces the stored body, while InnerText gives the
            ' tag-free text later used as the media note.
            bodyText = storyHtml.DocumentNode.InnerHtml
            storyText = storyHtml?.DocumentNode?.InnerText
            If storyHtml.DocumentNode IsNot Nothing AndAlso storyHtml.DocumentNode.ChildNodes.Any() Then
                ' Highlight marking only runs when the parsed body has at least one node;
                ' otherwise HasHighlightWords keeps its previous value.
                story.HasHighlightWords = DatabaseSettings.MarkHighlightWords(bodyText, DatabaseSettings.StoryHighlightFont.Color)
            End If
            story.Body = bodyText
        End If
        ' Carriage returns and line feeds are allowed in the body; any other code below 32 is
        ' logged once and the scan stops, for example a tab at position 5 logs "position 5 [Code
        ' 0x09]".
        For n = 1 To Len(bodyText)
            Select Case Asc(Mid$(bodyText, n, 1))
                Case 13, 10
                Case Is < 32
                    Append($"Invalid character in Story Body at position {n} [Code 0x{Asc(Mid$(bodyText, n, 1)).ToString("X2")}]", DebugMode.Main, DebugIndent.None)
                    Exit For
            End Select
        Next

        ' A 300-character title has its full text appended to Notes (after a new line if Notes
        ' already has text) and keeps its first 250 characters followed by "...".
        If story.Title.Length > 250 Then
            If Not String.IsNullOrWhiteSpace(story.Notes) Then story.Notes &= Environment.NewLine
            story.Notes &= "Title Truncated.  Full Title: " & story.Title
            story.Title = story.Title.Substring(0, 250) & "..."
        End If
        story.Author = Left(story.Author, 250)
        story.ApprovedBy = Left(story.ApprovedBy, 250)
        story.Used = Left(story.Used, 250)
        story.WebTitle = Left(story.WebTitle, 250)
        story.WebSubTitle = Left(story.WebSubTitle, 250)
        story.OutCue = Left(story.OutCue, 250)
        story.Cut = Left(story.Cut, 250)
        story.OriginalAudioFile = Left(story.OriginalAudioFile, 250)
        story.ExternalReference = Left(story.ExternalReference, 250)

        Try
        ' The same connection serves the story write, the category lookup, the audio rows and any
        ' edit history calls below.
        Using myConnection = Await GetNewDbConnectionAsync
            Dim command As String
            'Create our command dependant upon what we want to do (new record or modify record)
            command = ""
            ' One batch lets the server choose between UPDATE and INSERT; only the INSERT branch
            ' sets GUID and Created, so those never change on later saves, and it ends by
            ' selecting SCOPE_IDENTITY to return the new key.
            command = "IF EXISTS(SELECT [Reference] FROM [Stories] WHERE [Reference] = @Reference) "
            command &= "UPDATE [Stories] SET 
                            SourceReference = @SourceReference,
                            Category = @Category,
                            Type = @Type,
                            Priority = @Priority,
                            HasHighlightWords = @HasHighlightWords,
                            Flags = @Flags,
                            Title = @Title,
                            Author = @Author,
                            ApprovedBy=@ApprovedBy,
                            Used=@Used,
                            Hyperlink = @Hyperlink,
                            Body = @Body,
                            BodyShort = @BodyShort,
                            WebTitle = @WebTitle,
                            WebSubTitle = @WebSubTitle,
                            WebBody = @WebBody,
                            WebBodyShort = @WebBodyShort,
                            DABBody = @DABBody,
                            OutCue = @OutCue,
                            Cut = @Cut,
                            OriginalAudioFile = @OriginalAudioFile,
                            ExternalReference = @ExternalReference,
                            Notes = @Notes,
                            LastModified = @LastModified,
                            StartDate = @StartDate,
                            EndDate = @EndDate,
                            KillDate = @KillDate 
                            WHERE [Reference] = @Reference 
                    ELSE
                            INSERT INTO [Stories] (GUID,
                            SourceReference,
                            Created,
                            Category,
                            Type,
                            Priority,
                            HasHighlightWords,
                            Flags,
                            Title,
                            Author,
                            ApprovedBy,
                            Used,
                            Hyperlink,
                            Body,
                            BodyShort,
                            WebTitle,
                            WebSubTitle,
                            WebBody,
                            WebBodyShort,
                            DABBody,
                            OutCue,
                            Cut,
                            OriginalAudioFile,
                            ExternalReference,
                            Notes,
                            LastModified,
                            StartDate,
                            EndDate,
                            KillDate) 
                    VALUES (@GUID,
                            @SourceReference,
                            @Created,
                            @Category,
                            @Type,
                            @Priority,
                            @HasHighlightWords,
                            @Flags,
                            @Title,
                            @Author,
                            @ApprovedBy,
                            @Used,
                            @Hyperlink,
                            @Body,
                            @BodyShort,
                            @WebTitle,
                            @WebSubTitle,
                            @WebBody,
                            @WebBodyShort,
                            @DABBody,
                            @OutCue,
                            @Cut,
                            @OriginalAudioFile,
                            @ExternalReference,
                            @Notes,
                            @LastModified,
                            @StartDate,
                            @EndDate,
                            @KillDate); 
                            SELECT SCOPE_IDENTITY()"

            ' Stays 0 for new stories; it only matters for existing ones, where it holds the
            ' category stored before this save.
            Dim originalCategory As Integer
            Using myCommand As New SqlCommand(command, myConnection)
                With myCommand.Parameters
                    ' Each nullable value is bound through If(value, DBNull.Value) so that a
                    ' Nothing field is written as SQL NULL rather than leaving the parameter
                    ' without a value.
                    .AddWithValue("@Reference", story.Reference)
                    .AddWithValue("@GUID", story.GUID)
                    .AddWithValue("@SourceReference", If(story.SourceReference, DBNull.Value))
                    .AddWithValue("@Created", story.CreatedDateUtc)
                    .AddWithValue("@Category", story.Category)
                    ' Type is always written as 0 regardless of the story's contents.
                    .AddWithValue("@Type", 0)
                    .AddWithValue("@Priority", story.Priority)
                    .AddWithValue("@HasHighlightWords", story.HasHighlightWords)
                    .AddWithValue("@Flags", CInt(story.Flags))
                    .AddWithValue("@Title", If(story.Title, DBNull.Value))
                    .AddWithValue("@Author", If(story.Author, DBNull.Value))
                    .AddWithValue("@ApprovedBy", If(story.ApprovedBy, DBNull.Value))
                    .AddWithValue("@Used", If(story.Used, DBNull.Value))
                    .AddWithValue("@Hyperlink", If(story.HyperLink, DBNull.Value))
                    ' Body, WebBody, WebBodyShort and Notes each pass through TrimHtmlElements
                    ' with the "p" element name before binding; Notes is processed after the
                    ' title-truncation note was added to it.
                    Dim body As String = NewsCoreShared.TrimHtmlElements(storyHtml, story.Body, "p", True, True)
                    .AddWithValue("@Body", If(body, DBNull.Value))
                    .AddWithValue("@BodyShort", If(story.BodyShort, DBNull.Value))
                    .AddWithValue("@WebTitle", If(story.WebTitle, DBNull.Value))
                    .AddWithValue("@WebSubTitle", If(story.WebSubTitle, DBNull.Value))
                    body = NewsCoreShared.TrimHtmlElements(storyHtml, story.WebBody, "p", True, True)
                    .AddWithValue("@WebBody", If(body, DBNull.Value))
                    body = NewsCoreShared.TrimHtmlElements(storyHtml, story.WebBodyShort, "p", True, True)
                    .AddWithValue("@WebBodyShort", If(body, DBNull.Value))
                    .AddWithValue("@DABBody", If(story.DabBody, DBNull.Value))
                    .AddWithValue("@OutCue", If(story.OutCue, DBNull.Value))
                    .AddWithValue("@Cut", If(story.Cut, DBNull.Value))
                    .AddWithValue("@OriginalAudioFile", If(story.OriginalAudioFile, DBNull.Value))
                    .AddWithValue("@ExternalReference", If(story.ExternalReference, DBNull.Value))
                    body = NewsCoreShared.TrimHtmlElements(storyHtml, story.Notes, "p", True, True)
                    .AddWithValue("@Notes", If(body, DBNull.Value))
                    ' LastModified is stamped with the current UTC time at binding, not taken from
                    ' story.LastModifiedDateUtc.
                    .AddWithValue("@LastModified", Now().ToUniversalTime)
                    ' Dates earlier than the smallest value SQL Server's datetime type accepts,
                    ' such as an unset DateTime.MinValue, are written as NULL.
                    .AddWithValue("@StartDate", If(story.StartDateUtc >= SqlDateTime.MinValue.Value, story.StartDateUtc, DBNull.Value))
                    .AddWithValue("@EndDate", If(story.EndDateUtc >= SqlDateTime.MinValue.Value, story.EndDateUtc, DBNull.Value))
                    .AddWithValue("@KillDate", If(story.DeleteDateUtc >= SqlDateTime.MinValue.Value, story.DeleteDateUtc, DBNull.Value))
                End With
                ' New stories run the batch as a scalar so the returned identity becomes the
                ' story's reference, which the audio rows and history below depend on.
                If newRec Then
                    'Have an unique reference number
                    With story
                        .Reference = Val(Await myCommand.ExecuteScalarRetryAsync(5, 250))
                    End With
                Else
                    'Need to find a category number
                    Using originalCommand = New SqlCommand("SELECT [Category] FROM [Stories] WHERE [Reference] = @Ref", myConnection)
                        originalCommand.Parameters.AddWithValue("@Ref", story.Reference)
                        originalCategory = CType(Await originalCommand.ExecuteScalarRetryAsync(5, 250), Integer)
                    End Using
                    'Here we are updating as there is already a record for that news number
                    Await myCommand.ExecuteNonQueryRetryAsync(5, 250)

                End If
            End Using
            ' Audio links are replaced wholesale: every existing row for the story is deleted and
            ' the current list reinserted, so a story with no attachments ends with none.
            Using deleteCommand = New SqlCommand("DELETE FROM [StoriesAudio] WHERE [StoryReference] = @StoryID", myConnection)
                deleteCommand.Parameters.AddWithValue("@StoryID", story.Reference)
                Await deleteCommand.ExecuteNonQueryRetryAsync(5, 250)
            End Using
            If story.MediaAttachments.Any Then
                For Each audio In story.MediaAttachments
                    command = "INSERT INTO [StoriesAudio] ([StoryReference],[Position],[HDReference]) VALUES (@StoryReference,@Position,@MediaId);"
                    Using storyCommand2 = New SqlCommand(command, myConnection)
                        storyCommand2.Parameters.AddWithValue("@StoryReference", story.Reference)
                        storyCommand2.Parameters.AddWithValue("@Position", audio.Position)
                        storyCommand2.Parameters.AddWithValue("@MediaId", audio.MediaId)
                        Await storyCommand2.ExecuteNonQueryRetryAsync(5, 250)
                    End Using
                Next
            End If

            ' Media items are only touched when the caller asks for it and the database setting
            ' allows it; only attachments passing MediaAttachmentRemoved are processed.
            If updateMediaItems AndAlso DatabaseSettings.UpdateAudioWithStoryDetails Then
                'Need to comple this otherwise when the list is compled there are some items that are not synchronised
                If story.MediaAttachments?.Any() = True Then
                    For Each audio In story.MediaAttachments.Where(AddressOf MediaAttachmentRemoved)
                        Dim audioItem = MyriadDatabase.Media.ReadItem(audio.MediaId, 0, MediaItemAdditionalInfoEnum.Notes, False, True)
                        If audioItem IsNot Nothing Then
                            ' Each item takes the trimmed story title, loses its first artist name
                            ' and description, and is marked as a news document.
                            audioItem.ItemTitle = Trim$(story.Title)
                            If audioItem.Artists.Any Then audioItem.Artists(0).ArtistName = ""
                            audioItem.ItemDescription = ""
                            audioItem.ContentType = MediaContentTypesEnum.News
                            audioItem.ItemType = MediaItemTypes.Document
                            ' The item is written back only when the story has plain text;
                            ' otherwise the in-memory changes above are not saved.
                            If storyText > "" Then
                                ' An existing News-type note is overwritten with the story text;
                                ' if none exists, one is created and added.
                                Dim storyTextNote = audioItem.Notes.Where(Function(currentNote) currentNote.NoteType = NoteType.NotesTypeEnum.News).FirstOrDefault()
                                If storyTextNote Is Nothing Then
                                    storyTextNote = New MediaNote(storyText, NoteType.NotesTypeEnum.News)
                                    audioItem.Notes.Add(storyTextNote)
                                Else
                                    storyTextNote.Notes = storyText
                                End If
                                MyriadDatabase.Media.WriteItem(audioItem, MediaItemAdditionalInfoEnum.Notes, MyriadMedia.WriteMediaItemFlags.UpdateNotes)
                            End If
                        End If
                    Next
                End If
            End If

            ' Cleared only after all story and audio writes have succeeded.
            story.IsEdited = False
            ' One timestamp is shared by both history entries and the last-filed marker so they
            ' line up.
            Dim locked = Now()
            ' True only for an existing story whose stored category differed from the one just
            ' saved.
            Dim musicWasChanged As Boolean = Not newRec AndAlso originalCategory <> story.Category
            'Add to edit history table
            If musicWasChanged Then
                Dim NewCategory As Category = Nothing
                Dim allCat As New Category
                ' FindCategory searches a temporary root holding all story categories; if no match
                ' is found the message falls back to the numeric category.
                allCat.Categories.AddRange(_StoryCategories)
                FindCategory(story.Category, allCat, NewCategory)
                Await AddToEditHistoryAsync(NewsItemTypeEnum.Story, story.Reference, locked.ToUniversalTime,
                                      $"Story moved to Category '{If(NewCategory IsNot Nothing, NewCategory.Description, story.Category)}'")
            End If
            ' Logged for every save, for example "Story Saved, body length 12,345", with digits
            ' grouped by the current culture, or "Empty" when the body is blank.
            Await AddToEditHistoryAsync(NewsItemTypeEnum.Story, story.Reference, locked.ToUniversalTime, $"Story {IIf(newRec, "Created", "Saved")}, body length {If(String.IsNullOrWhiteSpace(story.Body), "Empty", FormatNumber(story.Body.Length, 0, TriState.UseDefault, TriState.UseDefault, TriState.True))}")

            Await SetLastItemFiledAsync(NewsItemTypeEnum.Story, locked)
            Dim editor = CurrentUser
            RaiseEvent StoryWritten(Me, New UnitaryEventArgs(Of NewsItemBase)(story))
            ' The returned value is the reference used for all writes above, newly assigned for
            ' inserted stories.
            Return New IntegerResult(story.Reference)
        End Using
        Finally
            ' Runs on success and on any exception from the database work, pairing with the
            ' EnterMethod2 call.
            ExitMethod2(DebugMode.Main, "", methodName)
        End Try
    End Function

End Class
End Namespace
