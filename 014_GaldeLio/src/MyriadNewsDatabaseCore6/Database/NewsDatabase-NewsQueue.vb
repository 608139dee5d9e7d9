' Loads one news story from SQL Server, then fills in its image attachments and media attachments
' on the same connection. The story is looked up by reference number when that is positive,
' otherwise by GUID. Media details such as duration, title, artist and whether the audio content
' exists come from the separate Myriad database layer and are matched to attachments by media id.
' Exceptions are logged and returned inside the ObjectResult rather than thrown. A story that is
' not found gives a result wrapping Nothing.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.News.NewsQueue
Imports GaldeLio.MyriadDatabaseCore6.News.Stories

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase

#Region "Story handling"

	''' <summary>
	''' Read a single story using its reference code
	''' </summary>
	''' <param name="reference">Reference number</param>
	''' <param name="guid">GUID - used when the reference number is 0 or less</param>
	Private Async Function PrvReadStoryAsync(reference As Integer, guid As Guid) As Task(Of ObjectResult(Of Story))
		' Stays Nothing unless the story query returns a row, which is what triggers the early
		' return before the attachment queries.
		Dim ReadStory As Story = Nothing

		Try
			Using dbConn = Await GetNewDbConnectionAsync()

				'Get story details
				Dim SQL = "SELECT * FROM [Stories] "
				' A reference of 0 or less switches to GUID lookup, so reference 0 plus a GUID
				' builds "SELECT * FROM [Stories]  WHERE Guid = @Guid".
				If reference > 0 Then
					SQL &= " WHERE Reference = @ID"
				Else
					SQL &= " WHERE Guid = @Guid"
				End If
				Using dbCmd As New SqlCommand(SQL, dbConn)
					' Repeats the same reference > 0 test so the parameter supplied always matches
					' the WHERE clause chosen above.
					If reference > 0 Then
						dbCmd.Parameters.AddWithValue("@ID", reference)
					Else
						dbCmd.Parameters.AddWithValue("@GUID", guid)
					End If
					Using dbReader = Await DatabaseMethods.ExecuteReaderRetryAsync(dbCmd, 5, 250)
						' Only the first matching row is read; any further rows are ignored.
						If Await dbReader.ReadAsync Then

							ReadStory = New Story
							' Every column goes through SafeItem with a fallback; GUID, Title and
							' Author fall back to the value the new Story already holds rather
							' than a literal.
							ReadStory.Reference = SafeItem(Of Integer)(dbReader, NameOf(Database.Stories.TableFieldNames.Reference), 0)
							ReadStory.GUID = SafeItem(Of Guid)(dbReader, "GUID", ReadStory.GUID)
							ReadStory.SourceReference = SafeItem(Of Integer)(dbReader, NameOf(Database.Stories.TableFieldNames.SourceReference), 0)
							ReadStory.CreatedDateUtc = SafeItem(Of Date)(dbReader, NameOf(Database.Stories.TableFieldNames.CreateDateUtc), Date.MinValue)
							ReadStory.Category = SafeItem(Of Integer)(dbReader, NameOf(Database.Stories.TableFieldNames.Category), 0)
							ReadStory.Priority = SafeItem(Of Integer)(dbReader, NameOf(Database.Stories.TableFieldNames.Priority), 0)
							ReadStory.HasHighlightWords = SafeItem(Of Boolean)(dbReader, NameOf(Database.Stories.TableFieldNames.HasHighlightWords), False)
							' A missing flags value defaults to AutoCategorised, not to an empty
							' flag set.
							ReadStory.Flags = SafeItem(Of StoryInfo.StoryFlagsEnum)(dbReader, NameOf(Database.Stories.TableFieldNames.Flags), StoryInfo.StoryFlagsEnum.AutoCategorised)
							ReadStory.Title = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.Title), ReadStory.Title)
							ReadStory.Author = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.Author), ReadStory.Author)
							ReadStory.HyperLink = SafeItem(dbReader, "Hyperlink", "")
							ReadStory.Body = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.Body), "")
							ReadStory.BodyShort = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.BodyShort), "")
							ReadStory.WebTitle = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.WebTitle), "")
							ReadStory.WebSubTitle = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.WebSubTitle), "")
							ReadStory.WebBody = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.WebBody), "")
							ReadStory.WebBodyShort = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.WebBodyShort), "")
							ReadStory.DabBody = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.DABBody), "")
							ReadStory.OutCue = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.OutCue), "")
							ReadStory.Cut = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.Cut), "")
							ReadStory.OriginalAudioFile = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.OriginalAudioFile), "")
							ReadStory.ExternalReference = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.ExternalReference), "")
							ReadStory.Notes = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.Notes), "")
							' Unlike the other dates, this one is read as a String with a Nothing
							' default.
							ReadStory.LastModifiedDateUtc = SafeItem(dbReader, NameOf(Database.Stories.TableFieldNames.LastModifiedUtc), CType(Nothing, String))
							ReadStory.StartDateUtc = SafeItem(Of Date)(dbReader, NameOf(Database.Stories.TableFieldNames.StartDateUtc), Date.MinValue)
							ReadStory.EndDateUtc = SafeItem(Of Date)(dbReader, NameOf(Database.Stories.TableFieldNames.EndDateUtc), Date.MinValue)
							' The KillDateUtc column feeds DeleteDateUtc.
							ReadStory.DeleteDateUtc = SafeItem(Of Date)(dbReader, NameOf(Database.Stories.TableFieldNames.KillDateUtc), Date.MinValue)
						End If

						'Get attachments
					End Using
				End Using
				' For a missing story this returns straight away, skipping the attachment and
				' media queries, WordsPerMinute and the IsEdited reset.
				If ReadStory Is Nothing Then
					Return New ObjectResult(Of Story)(ReadStory)
				End If
				' Ordering by Position means AddExistingAttachment receives the image filenames in
				' display order; only ImageFilename is taken from each row.
				Using dbCmd As New SqlCommand("SELECT * FROM [StoryAttachments] WHERE [StoryReference] = @ID ORDER BY [Position]", dbConn)
					dbCmd.Parameters.AddWithValue("@ID", ReadStory.Reference)
					Using dbReader = Await DatabaseMethods.ExecuteReaderRetryAsync(dbCmd, 5, 250)
						Do While Await dbReader.ReadAsync
							ReadStory.AddExistingAttachment(SafeItem(dbReader, "ImageFilename", ""))
						Loop
					End Using
				End Using

				'Now get media items
				Using dbCmd As New SqlCommand("SELECT * FROM [StoryMedia] WHERE [StoryReference] = @ID ORDER BY [Position]", dbConn)
					dbCmd.Parameters.AddWithValue("@ID", ReadStory.Reference)
					Using dbReader = Await DatabaseMethods.ExecuteReaderRetryAsync(dbCmd, 5, 250)
						Do While Await dbReader.ReadAsync
							' Rows arrive in Position order, so MediaAttachments keeps the stored
							' sequence.
							Dim NewItem As New StoryMediaAttachment With {.StoryReference = SafeItem(Of Integer)(dbReader, NameOf(StoryMediaAttachment.StoryReference), 0),
																		.Position = SafeItem(Of Integer)(dbReader, NameOf(StoryMediaAttachment.Position), 0),
																		.MediaId = SafeItem(Of Integer)(dbReader, NameOf(StoryMediaAttachment.MediaId), 0),
																		.Reference = SafeItem(Of Integer)(dbReader, NameOf(StoryMediaAttachment.Reference), 0)}
							ReadStory.MediaAttachments.Add(NewItem)
						Loop

						'Get any media details - we need to do these separately as Myriad may be using a separate database (we've come across this situation)
						Dim MediaList = (From a In ReadStory.MediaAttachments Select MediaId = a.MediaId).Distinct.ToList
						Dim MediaItems = Await Me.MyriadDatabase.Media.ReadItemsAsync(MediaList, 0, False, MediaItemAdditionalInfoEnum.None)
						' If the lookup returns Nothing or no Result, attachments keep only their
						' ids and positions, with no duration, title or existence flag.
						If MediaItems?.Result IsNot Nothing Then
							For Each NewsMedia As StoryMediaAttachment In ReadStory.MediaAttachments
								Dim FoundMedia = (From a In MediaItems.Result Where a.MediaId = NewsMedia.MediaId).FirstOrDefault
								If FoundMedia IsNot Nothing Then
									'Update the media attachment with the length, title & artist
									NewsMedia.Duration = FoundMedia.MediaLength.Length
									' The display override wins when it is non-empty; for example,
									' DisplayAs "" with ItemTitle "Headlines" gives Title
									' "Headlines". A Nothing string also fails the > "" test.
									NewsMedia.Title = If(FoundMedia.DisplayAs > "", FoundMedia.DisplayAs, FoundMedia.ItemTitle)
									NewsMedia.Artist = If(FoundMedia.DisplayBy > "", FoundMedia.DisplayBy, FoundMedia.ArtistNames)

									'Check if the file exists
									FoundMedia.CheckContentExists()
									' CheckContentExists is called first so ContentExists reflects
									' the current content state at the moment of the comparison.
									NewsMedia.MediaExists = FoundMedia.ContentExists = ContentExistsEnum.Exists
								End If
							Next
						End If
					End Using
				End Using

				' Set only for stories that were found and fully loaded.
				ReadStory.WordsPerMinute = DatabaseSettings.ReadWordsPerMinute
			End Using

		Catch ex As Exception
			BRDebug.AppendException(ex)
			' The failure is carried in the result, so callers must inspect it rather than catch
			' an exception.
			Return New ObjectResult(Of Story)(ex)
		End Try

		If ReadStory IsNot Nothing Then
			' Runs after the Try block so that it applies to every found story, whatever edits the
			' property setters flagged during loading.
			ReadStory.IsEdited = False	'This needs to be done down here (it gets set to true in various places when the fields are populated)
		End If

		Return New ObjectResult(Of Story)(ReadStory)
	End Function

#End Region


End Class
End Namespace
