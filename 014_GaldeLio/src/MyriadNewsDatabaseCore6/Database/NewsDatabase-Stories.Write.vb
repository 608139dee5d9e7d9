' Saves a news story to the Stories table, inserting it when it has no reference yet and updating
' it otherwise, and then brings its StoryMedia rows into line with the story's attachment list.
' Before any database work it changes the Story object itself: it sets the dates, a default title
' and a GUID, rebuilds the body HTML, derives a plain-text copy, sets the highlight flag, cuts
' long fields to 250 characters and HTML-decodes the story. All SQL runs over one connection, and
' new identities are written back to the story and its attachments. The later steps depend on
' those identities: deleting stale media rows, updating linked media items, writing edit history
' and the script file, and raising StoryWritten. Any exception is logged and rethrown.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Net
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports HtmlAgilityPack

Namespace MyriadNewsDatabaseCore6.Database
  Partial Public Class NewsDatabase

    ''' <summary>
    ''' Returns the story's reference, which is newly assigned for a new story. The updateMediaItems
    ''' flag only rewrites linked media items when DatabaseSettings.UpdateAudioWithStoryDetails is
    ''' also set.
    ''' </summary>
    Public Async Function WriteStoryAsync(ByVal story As Story, ByVal updateMediaItems As Boolean) As Task(Of IntegerResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.WriteStoryAsync
      ' Paired with ExitMethod2 in the Finally block, so the exit call runs on both the success
      ' and the exception path.
      EnterMethod2()

      Try
        If story Is Nothing Then
          Throw New InvalidOperationException("No Story to save.")
        End If

        ' Must be read before the insert writes the new identity into Reference. Later it chooses
        ' between "captured" and "saved" and skips the category-move check for new stories.
        Dim capture As Boolean = story.Reference = 0

        Dim strTextCopy As String = ""
        Dim strBodyCopy As String = ""
        Dim intReadCategory As Integer

        ' A missing creation date, or one at Date.MinValue, marks a first save, so both dates get
        ' the same instant. Otherwise only the last-modified date moves forward.
        If Not story.CreatedDateUtc.HasValue OrElse story.CreatedDateUtc.Value <= Date.MinValue Then
          'Set the create date
          story.CreatedDateUtc = Date.UtcNow
          story.LastModifiedDateUtc = story.CreatedDateUtc
        Else
          story.LastModifiedDateUtc = Date.UtcNow
        End If

        If String.IsNullOrWhiteSpace(story.Title) Then
          story.Title = "Untitled Story"
        Else
          'Scan the title to make sure it doesn't contain invalid characters
          For index As Integer = 1 To Len(story.Title)
            ' Codes below 32 are control characters. Only the first one is reported, and the title
            ' is kept unchanged. For example, a tab at position 5 logs "position 5 [Code 0x09]".
            ' Mid is 1-based, so positions count from 1.
            If Asc(Mid(story.Title, index, 1)) < 32 Then
              Append(String.Format("Invalid characters in Story Title at position {0} [Code 0x", index) & Asc(Mid(story.Title, index, 1)).ToString("X2") & "]")
              Exit For
            End If
          Next
        End If

        If story.GUID = Guid.Empty Then
          story.GUID = Guid.NewGuid
        End If

        Dim doc As New HtmlDocument

        ' In VB string comparison Nothing equals "", so an empty or missing body skips this block.
        ' strBodyCopy and strTextCopy then stay empty, which also disables the body scan and the
        ' media note update further down.
        If story.Body > "" Then
          doc.LoadHtml(story.Body)
          strBodyCopy = doc.DocumentNode.InnerHtml
          strTextCopy = doc.DocumentNode.InnerText

          'Convert the HTML to plain text.
          Try
            ' Replaces the InnerText fallback when conversion works. If it throws, the InnerText
            ' from the line above is entity-decoded instead, and if that also fails the raw
            ' InnerText is kept.
            strTextCopy = HtmlHelper.HtmlToText(story.Body) 'Remove all HTML elements and convert into plain text
          Catch ex As Exception
            'If html cannot be converted, just remove HTML entities
            Try
              strTextCopy = WebUtility.HtmlDecode(strTextCopy)
            Catch ex1 As Exception
            End Try
          End Try

          If doc.DocumentNode IsNot Nothing AndAlso doc.DocumentNode.ChildNodes.Any Then
            ' The highlight flag is only recalculated when the parsed document has nodes.
            ' Otherwise the story keeps its previous HasHighlightWords value.
            story.HasHighlightWords = DatabaseSettings.MarkHighlightWords(strBodyCopy, DatabaseSettings.StoryHighlightFont.Color)
          End If

          story.Body = strBodyCopy
        End If

        'Report the first invalid character in the body text
        For index As Integer = 1 To Len(strBodyCopy)
          Select Case Asc(Mid(strBodyCopy, index, 1))
            Case 13, 10
              'Valid characters
            Case Is < 32
              Append(String.Format("Invalid character in Story Body at position {0} [Code 0x", index) & Asc(Mid(strBodyCopy, index, 1)).ToString("X2") & "]")
              Exit For
          End Select
        Next

        ' A title longer than 250 characters is kept in full in Notes, on a new line when Notes
        ' already has text. It is then cut to 250 characters plus "...", so a 300-character title
        ' is stored as 253 characters.
        If story.Title.Length > 250 Then
          If Not String.IsNullOrWhiteSpace(story.Notes) Then
            story.Notes &= Environment.NewLine
          End If

          story.Notes &= "Title Truncated.  Full Title: " & story.Title

          story.Title = story.Title.Substring(0, 250) & "..."
        End If

        ' Left returns at most 250 characters and returns an empty string for Nothing, so these
        ' fields reach the parameters as text rather than NULL.
        story.Author = Left(story.Author, 250)

        'Fix to allow saving 'web' stuff
        story.WebTitle = Left(story.WebTitle, 250)
        story.WebSubTitle = Left(story.WebSubTitle, 250)

        story.OutCue = Left(story.OutCue, 250)
        story.Cut = Left(story.Cut, 250)
        story.OriginalAudioFile = Left(story.OriginalAudioFile, 250)
        story.ExternalReference = Left(story.ExternalReference, 250)

        HtmlDecodeStory(story)

        ' This single connection carries the upsert, the category read, every StoryMedia insert,
        ' update and delete, and the media-item writes that follow.
        Using Connection As SqlConnection = Await FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

          Dim tempSql As String = ""

          ' One batch decides on the server between UPDATE and INSERT. SELECT SCOPE_IDENTITY
          ' belongs to the INSERT branch, so the scalar call below yields the new identity.
          tempSql = "IF EXISTS(SELECT [Reference] FROM [Stories] WHERE [Reference] = @Reference) "

          tempSql &= "UPDATE [Stories] SET 
                            GUID = @GUID,
                            SourceReference = @SourceReference,
                            CreateDateUtc = @CreateDateUtc,
                            Category = @Category,
                            Priority = @Priority,
                            HasHighlightWords = @HasHighlightWords,
                            Flags = @Flags,
                            Title = @Title,
                            Author = @Author,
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
                            LastModifiedUtc = @LastModifiedUtc,
                            StartDateUtc = @StartDateUtc,
                            EndDateUtc = @EndDateUtc,
                            KillDateUtc = @KillDateUtc 
                            WHERE [Reference] = @Reference
                    ELSE
                            INSERT INTO [Stories] (GUID,
                            SourceReference,
                            CreateDateUtc,
                            Category,
                            Priority,
                            HasHighlightWords,
                            Flags,
                            Title,
                            Author,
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
                            LastModifiedUtc,
                            StartDateUtc,
                            EndDateUtc,
                            KillDateUtc) 
                    VALUES (@GUID,
                            @SourceReference,
                            @CreateDateUtc,
                            @Category,
                            @Priority,
                            @HasHighlightWords,
                            @Flags,
                            @Title,
                            @Author,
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
                            @LastModifiedUtc,
                            @StartDateUtc,
                            @EndDateUtc,
                            @KillDateUtc); 
                            SELECT SCOPE_IDENTITY()"

          Using sqlCmd As New SqlCommand(tempSql, Connection)

            Dim sqlParameters As SqlParameterCollection = sqlCmd.Parameters

            ' Only used by the EXISTS test and the UPDATE filter. For a new story it is 0.
            sqlParameters.AddWithValue("@Reference", story.Reference)
            sqlParameters.AddWithValue("@GUID", story.GUID)
            ' If(x, DBNull.Value) turns a Nothing value into DBNull so the column receives SQL
            ' NULL.
            sqlParameters.AddWithValue("@SourceReference", If(story.SourceReference, DBNull.Value))
            sqlParameters.AddWithValue("@CreateDateUtc", story.CreatedDateUtc)
            sqlParameters.AddWithValue("@Category", story.Category)
            sqlParameters.AddWithValue("@Priority", story.Priority)
            sqlParameters.AddWithValue("@HasHighlightWords", story.HasHighlightWords)
            ' The Flags enum is stored as its integer value.
            sqlParameters.AddWithValue("@Flags", CInt(story.Flags))
            sqlParameters.AddWithValue("@Title", If(story.Title, DBNull.Value))
            sqlParameters.AddWithValue("@Author", If(story.Author, DBNull.Value))
            sqlParameters.AddWithValue("@Hyperlink", If(story.HyperLink, DBNull.Value))
            ' Body, WebBody, WebBodyShort and Notes go through TrimHtmlElements with the shared
            ' HtmlDocument and the "p" tag. The other text fields are stored as they are.
            Dim strTemp As String = TrimHtmlElements(doc, story.Body, "p", True, True)
            sqlParameters.AddWithValue("@Body", If(strTemp, DBNull.Value))
            sqlParameters.AddWithValue("@BodyShort", If(story.BodyShort, DBNull.Value))
            sqlParameters.AddWithValue("@WebTitle", If(story.WebTitle, DBNull.Value))
            sqlParameters.AddWithValue("@WebSubTitle", If(story.WebSubTitle, DBNull.Value))
            strTemp = TrimHtmlElements(doc, story.WebBody, "p", True, True)
            sqlParameters.AddWithValue("@WebBody", If(strTemp, DBNull.Value))
            strTemp = TrimHtmlElements(doc, story.WebBodyShort, "p", True, True)
            sqlParameters.AddWithValue("@WebBodyShort", If(strTemp, DBNull.Value))
            sqlParameters.AddWithValue("@DABBody", If(story.DabBody, DBNull.Value))
            sqlParameters.AddWithValue("@OutCue", If(story.OutCue, DBNull.Value))
            sqlParameters.AddWithValue("@Cut", If(story.Cut, DBNull.Value))
            sqlParameters.AddWithValue("@OriginalAudioFile", If(story.OriginalAudioFile, DBNull.Value))
            sqlParameters.AddWithValue("@ExternalReference", If(story.ExternalReference, DBNull.Value))
            strTemp = TrimHtmlElements(doc, story.Notes, "p", True, True)
            sqlParameters.AddWithValue("@Notes", If(strTemp, DBNull.Value))
            ' Always has a value here, because the date block at the top sets it on both branches.
            sqlParameters.AddWithValue("@LastModifiedUtc", story.LastModifiedDateUtc.Value)
            ' Dates below the SQL datetime minimum cannot be stored, so they are sent as NULL. For
            ' example, an unset Date.MinValue becomes NULL. The same rule applies to the end and
            ' kill dates.
            sqlParameters.AddWithValue("@StartDateUtc", If(story.StartDateUtc < SqlDateTime.MinValue.Value, DBNull.Value, story.StartDateUtc))
            sqlParameters.AddWithValue("@EndDateUtc", If(story.EndDateUtc < SqlDateTime.MinValue.Value, DBNull.Value, story.EndDateUtc))
            sqlParameters.AddWithValue("@KillDateUtc", If(story.DeleteDateUtc < SqlDateTime.MinValue.Value, DBNull.Value, story.DeleteDateUtc))

            If capture Then
              'Capture a new story
              Dim retval As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(sqlCmd, 5, 250)
              story.Reference = CInt(Val(retval))
            Else
              ' The stored category is read before the UPDATE runs, so a category move can be
              ' detected and logged after the save.
              Using SqlCmd2 As New SqlCommand("SELECT [Category] FROM [Stories] WHERE [Reference] = @Ref", Connection)
                'Updating an existing story
                SqlCmd2.Parameters.AddWithValue("@Ref", story.Reference)
                Dim retVal As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(SqlCmd2, 5, 250)
                intReadCategory = CInt(retVal)
              End Using

              Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlCmd, 5, 250)
            End If

          End Using

          ' An attachment with Reference 0 (Integer Nothing) is new and takes its 1-based list
          ' index as Position. For example, a new item third in the list gets Position 3. Existing
          ' items keep their Position and only have it rewritten.
          If story.MediaAttachments.Any Then
            For Each objStoryMedia As StoryMediaAttachment In story.MediaAttachments
              If objStoryMedia.Reference = Nothing Then
                objStoryMedia.Position = story.MediaAttachments.IndexOf(objStoryMedia) + 1
              End If

              If objStoryMedia.Reference = Nothing Then
                tempSql = "INSERT INTO [StoryMedia] ([StoryReference],[Position],[MediaId]) VALUES (@StoryReference,@Position,@MediaId); SELECT SCOPE_IDENTITY()"
              Else
                tempSql = "UPDATE [StoryMedia] SET [Position] = @Position WHERE [Reference] = @Reference"
              End If

              Using sqlCmd As New SqlCommand(tempSql, Connection)
                With sqlCmd
                  ' Both statement forms receive all four parameters, and each statement uses only
                  ' the ones it names.
                  .Parameters.AddWithValue("@Reference", objStoryMedia.Reference)
                  .Parameters.AddWithValue("@StoryReference", story.Reference)
                  .Parameters.AddWithValue("@Position", objStoryMedia.Position)
                  .Parameters.AddWithValue("MediaId", objStoryMedia.MediaId)

                  If objStoryMedia.Reference = Nothing Then
                    Dim tempStorymedia As StoryMediaAttachment = objStoryMedia

                    Dim retval As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(sqlCmd, 5, 250)
                    ' The new identity is written back to the attachment so the delete step below
                    ' keeps its row.
                    tempStorymedia.Reference = CInt(retval)
                  Else
                    'Existing item
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlCmd, 5, 250)
                  End If
                End With
              End Using
            Next
          End If

          ' Built after the inserts, so it holds every attachment's current reference. References
          ' 12 and 15, for example, give "NOT IN (12,15)" in the delete below.
          Dim lstMediaIds As List(Of String) = (From item In story.MediaAttachments
                                                Select s = item.Reference.ToString).ToList
          ' An empty list would produce "NOT IN ()", which is invalid SQL. The placeholder keeps
          ' the statement valid as "NOT IN (0)".
          If Not lstMediaIds.Any Then lstMediaIds.Add(CStr(0)) 'Add a dummy item in case all media array is clear

          Using sqlCmdDelete As New SqlCommand("DELETE FROM [StoryMedia] WHERE [StoryReference] = @StoryID AND [Reference] NOT IN (" & Join(lstMediaIds.ToArray, ",") & ")", Connection)
            With sqlCmdDelete
              'Delete any media items no longer attached to the story
              .Parameters.AddWithValue("@StoryID", story.Reference)
              Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlCmdDelete, 5, 250)
            End With
          End Using


          If updateMediaItems AndAlso DatabaseSettings.UpdateAudioWithStoryDetails Then
            'Now update any audio elements attached to the story
            If Not Equals(story.MediaAttachments?.Any, False) Then
              ' Only attachments with a positive MediaId are touched. Each media item is retitled
              ' with the story title, its first artist name and description are cleared, and it is
              ' marked as a news bulletin.
              For Each attachment As StoryMediaAttachment In story.MediaAttachments.Where(Function(i) i.MediaId > 0)
                Dim objMedia As MediaItem = MyriadDatabase.Media.ReadItem(attachment.MediaId, 0, MediaItemAdditionalInfoEnum.Notes, False, True)

                If objMedia IsNot Nothing Then
                  objMedia.ItemTitle = Trim(story.Title)
                  If objMedia.Artists.Any Then
                    objMedia.Artists(0).ArtistName = "" 'Set artist name to nothing
                  End If
                  objMedia.ItemDescription = ""
                  objMedia.ContentType = MediaContentTypesEnum.News
                  objMedia.ItemType = MediaItemTypes.TalkingNewsBulletin

                  ' The media item is only written back when the story has plain text. With an
                  ' empty body, the title and type changes made above are never saved.
                  If strTextCopy > "" Then
                    'Add
                    Dim note = objMedia.Notes.Where(Function(i) i.NoteType = NoteType.NotesTypeEnum.Story).FirstOrDefault

                    If note Is Nothing Then
                      note = New MediaNote(strTextCopy, NoteType.NotesTypeEnum.Story)
                      objMedia.Notes.Add(note)
                    Else
                      note.Notes = strTextCopy
                    End If

                    MyriadDatabase.Media.WriteItem(objMedia, MediaItemAdditionalInfoEnum.Notes, WriteMediaItemFlags.PreventNoteTypeReset)
                  End If
                End If
              Next attachment
            End If
          End If

          'Reset the edited flag
          story.IsEdited = False

          ' Local time is used for the last-item-filed value, and its UTC form is used for the
          ' history entries.
          Dim endSave As Date = Now

          Dim retCategory As Category = Nothing

          'Check if the category has changed
          Dim userCategory As New Category

          ' The configured categories are searched under a temporary root. When no match is found,
          ' retCategory stays Nothing and the history text falls back to the numeric category.
          userCategory.Categories.AddRange(DatabaseSettings.StoryCategories)
          FindCategory(story.Category, userCategory, retCategory)

          ' Existing stories only. Example: a story read with category 3 and saved with category 5
          ' logs a move to category 5's description.
          If Not capture AndAlso intReadCategory <> story.Category Then
            Await AddToEditHistoryAsync(NewsItemTypeEnum.Story, story.Reference, endSave.ToUniversalTime, String.Format("Story moved to Category '{0}'", If(retCategory IsNot Nothing, retCategory.Description, story.Category)))
          End If

          If retCategory IsNot Nothing Then
            If retCategory.WriteToScriptFile Then
              Try
                ' Overwrites a .txt file, named from the sanitised category description, in the
                ' Scripts folder with the plain-text copy. A failure is ignored, so the save still
                ' succeeds.
                IO.File.WriteAllText(IO.Path.Combine(MyriadDatabase.FileLocations.Scripts, SanitiseString(retCategory.Description) & ".txt"), strTextCopy)
              Catch ex As Exception

              End Try
            End If
          End If

          ' The body length is formatted with digit grouping, for example 12345 shows as "12,345"
          ' in a culture that uses commas.
          Await AddToEditHistoryAsync(NewsItemTypeEnum.Story, story.Reference, endSave.ToUniversalTime, String.Format("Story {0}, body length {1}", IIf(capture, "captured", "saved"), FormatNumber(story.Body.Length, 0, , , True)))
          Await SetLastItemFiledAsync(NewsItemTypeEnum.Story, endSave)

          Dim thisUser As MyriadUser = CurrentUser
          ' Raised only after every write and history entry above has completed, with the updated
          ' story as the event argument.
          RaiseEvent StoryWritten(Me, New UnitaryEventArgs(Of NewsItemBase)(story))

          Return New IntegerResult(story.Reference)

        End Using

      Catch ex As Exception
        ' Logged here, then rethrown so the caller still sees the failure.
        AppendException2(ex)

        Throw
      Finally
        ExitMethod2()
      End Try

    End Function

  End Class
End Namespace
