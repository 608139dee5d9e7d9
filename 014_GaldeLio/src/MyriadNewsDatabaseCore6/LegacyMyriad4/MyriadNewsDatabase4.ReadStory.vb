' Loads one news story by its reference number and returns it wrapped in an ObjectResult. The
' Stories row fills the Story fields through SafeItem, with a default for each column. If a row
' was found, the same open connection is then used to read the story's image attachments, its
' media attachments and the words-per-minute setting. Any exception is logged and turned into a
' failed result carrying a message.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4

  Async Function ReadStoryAsync(reference As Integer) As Task(Of ObjectResult(Of MyriadDatabaseCore6.News.Stories.Story)) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.ReadStoryAsync
    Dim story As MyriadDatabaseCore6.News.Stories.Story = Nothing
    Try
      Using connection As SqlConnection = Await GetNewDbConnectionAsync()
        Using command As New SqlCommand("SELECT * FROM [Stories] WHERE [Reference] = @ID", connection)
          command.Parameters.AddWithValue("@ID", reference)
          Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(command, 5, 250)
            ' Only the first matching row is read. If no row matches, story stays Nothing, and the
            ' caller gets a success result holding Nothing rather than an error.
            If Await reader.ReadAsync Then
              story = New MyriadDatabaseCore6.News.Stories.Story
              With story
                .Reference = SafeItem(Of Int32)(reader, "Reference", 0)
                ' The default is the GUID the new Story already holds, so a missing or null column
                ' keeps that value. Title, Author and ApprovedBy below follow the same pattern.
                .GUID = SafeItem(Of Guid)(reader, "GUID", story.GUID)
                .SourceReference = SafeItem(Of Int32)(reader, "SourceReference", 0)
                .CreatedDateUtc = SafeItem(Of DateTime)(reader, "Created", DateTime.MinValue)
                .Category = SafeItem(Of Int32)(reader, "Category", 0)
                .Priority = SafeItem(Of Int32)(reader, "Priority", 0)
                .HasHighlightWords = SafeItem(Of Boolean)(reader, "HasHighlightWords", False)
                ' A missing Flags value falls back to the Text flag.
                .Flags = SafeItem(Of MyriadDatabaseCore6.News.Stories.StoryInfo.StoryFlagsEnum)(reader, "Flags", MyriadDatabaseCore6.News.Stories.StoryInfo.StoryFlagsEnum.Text)

                .Title = SafeItem(Of String)(reader, "Title", story.Title)
                .Author = SafeItem(Of String)(reader, "Author", story.Author)
                .ApprovedBy = SafeItem(Of String)(reader, "ApprovedBy", story.ApprovedBy)
                .Used = SafeItem(Of String)(reader, "Used", "")
                .HyperLink = SafeItem(Of String)(reader, "Hyperlink", "")
                .Body = SafeItem(Of String)(reader, "Body", "")
                .BodyShort = SafeItem(Of String)(reader, "BodyShort", "")
                .WebTitle = SafeItem(Of String)(reader, "WebTitle", "")
                .WebSubTitle = SafeItem(Of String)(reader, "WebSubTitle", "")
                .WebBody = SafeItem(Of String)(reader, "WebBody", "")
                .WebBodyShort = SafeItem(Of String)(reader, "WebBodyShort", "")
                .DabBody = SafeItem(Of String)(reader, "DABBody", "")
                .OutCue = SafeItem(Of String)(reader, "OutCue", "")
                .Cut = SafeItem(Of String)(reader, "Cut", "")
                .OriginalAudioFile = SafeItem(Of String)(reader, "OriginalAudioFile", "")

                .ExternalReference = SafeItem(Of String)(reader, "ExternalReference", "")
                .Notes = SafeItem(Of String)(reader, "Notes", "")

                ' Nothing for a Date gives Date.MinValue, so absent dates read as MinValue, like
                ' Created above.
                .LastModifiedDateUtc = SafeItem(Of Date)(reader, "LastModified", Nothing)

                .StartDateUtc = SafeItem(Of Date)(reader, "StartDate", Nothing)
                .EndDateUtc = SafeItem(Of Date)(reader, "EndDate", Nothing)
                .DeleteDateUtc = SafeItem(Of Date)(reader, "KillDate", Nothing)

              End With
            End If
          End Using
        End Using
        ' The first reader has been disposed by this point. That frees the shared connection for
        ' the following commands, since a SqlConnection normally allows only one open reader at a
        ' time.
        If story IsNot Nothing Then
          ' Bring in the attachments
          Using command As New SqlCommand("SELECT * FROM [StoryAttachments] WHERE [StoryReference] = @ID ORDER BY [Position]", connection)
            command.Parameters.AddWithValue("@ID", reference)
            Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(command, 5, 250)
              Do While Await reader.ReadAsync
                ' Image filenames are added in the order of the Position column.
                story.AddExistingAttachment(SafeItem(Of String)(reader, "ImageFilename", ""))
              Loop
            End Using
          End Using
          story.MediaAttachments = Await ReadStoryMediaAttachmentsAsync(connection, story.Reference)

          ' Words per minute comes from the database settings, not from the story row.
          story.WordsPerMinute = DatabaseSettings.ReadWordsPerMinute
        End If
      End Using

    Catch ex As Exception
      ' Any partly built story is dropped, and the result carries Nothing plus the reference and
      ' exception message.
      ___BRDebug.AppendException2(ex)
      Return New ObjectResult(Of MyriadDatabaseCore6.News.Stories.Story)(Nothing, $"Could Not read Story reference {reference}: {ex.Message}")
    End Try
    Return New ObjectResult(Of MyriadDatabaseCore6.News.Stories.Story)(story)
  End Function


End Class
End Namespace
