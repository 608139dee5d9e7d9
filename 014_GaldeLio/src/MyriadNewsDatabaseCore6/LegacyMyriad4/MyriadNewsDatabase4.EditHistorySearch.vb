' Searches the edit history table with optional filters, and loads a story's audio attachments
' together with their media details. The search builds one SQL statement, adding a TOP clause and
' one WHERE condition with its matching parameter for each filter supplied. It runs the statement
' through the retry reader and wraps either the rows or the caught exception in an ObjectResult.
' The attachment reader uses a connection passed in by the caller and first reads position and
' media id rows. It then fetches all the distinct media ids in one media database call and copies
' duration, title, artist and content presence onto each matching attachment.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SqlClient

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
    Partial Public Class MyriadNewsDatabase4
        Implements INewsDatabase, INewsSr6, System.ComponentModel.INotifyPropertyChanged

#Region " Edit History "

        ''' <summary>
        ''' Failures never propagate to the caller; the returned ObjectResult carries either the
        ''' list or the exception.
        ''' </summary>
        Public Async Function SearchNewsStoriesEditHistoryAsync(params As SearchNewsEditHistoryParams) As Threading.Tasks.Task(Of ObjectResult(Of List(Of EditHistoryItem))) Implements INewsDatabase.SearchNewsStoriesEditHistoryAsync
            Dim result As List(Of EditHistoryItem) = Nothing
            Try
                Using conn As SqlConnection = Await GetNewDbConnectionAsync()
                    Dim searchConditions As New List(Of String)
                    Using cmd As SqlCommand = conn.CreateCommand
                        cmd.Connection = conn
                        cmd.CommandText = "SELECT "
                        ' A MaxResults of zero or less leaves the row count unlimited; for
                        ' example, 50 produces "SELECT  TOP 50" ahead of the column list.
                        If params.MaxResults > 0 Then
                            cmd.CommandText += String.Format(" TOP {0}", params.MaxResults)
                        End If
                        ' The LEFT JOIN keeps every history row, and the ItemType test in the join
                        ' means only story-type entries pick up a title; other rows get a null
                        ' TITLE.
                        cmd.CommandText += String.Format(" [EditHistory].*, [Stories].[Title] AS TITLE 
                                        FROM [EditHistory] LEFT JOIN [Stories] ON [EditHistory].ItemReference = [Stories].[Reference] AND [EditHistory].[ItemType] = {0} ", Val(NewsItemTypeEnum.Story))
                        ' Each filter appends its condition and adds its parameter together, so
                        ' the placeholder in the SQL text always has a value bound to it.
                        If params.StartDateUtc IsNot Nothing Then
                            searchConditions.Add("([ActionDate] >= @StartDate)")
                            cmd.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value)
                        End If
                        If params.EndDateUtc IsNot Nothing Then
                            searchConditions.Add("([ActionDate] <= @EndDate)")
                            cmd.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value)
                        End If
                        If params.ItemType IsNot Nothing Then
                            searchConditions.Add("([EditHistory].[ItemType] = @ItemType)")
                            cmd.Parameters.AddWithValue("@ItemType", params.ItemType)
                        End If
                        ' Location and login values go to LIKE unchanged, so they match exactly
                        ' unless the caller includes wildcards themselves.
                        If Not String.IsNullOrWhiteSpace(params.LocationName) Then
                            searchConditions.Add("([ComputerName] LIKE @Location)")
                            cmd.Parameters.AddWithValue("@Location", params.LocationName)
                        End If
                        If Not String.IsNullOrWhiteSpace(params.LoginName) Then
                            searchConditions.Add("([LoginName] LIKE @Login)")
                            cmd.Parameters.AddWithValue("@Login", params.LoginName)
                        End If
                        If Not String.IsNullOrWhiteSpace(params.Notes) Then
                            searchConditions.Add("([EditHistory].[Notes] LIKE @Notes)")
                            ' Notes are wrapped in percent signs for a contains match; "fire"
                            ' becomes "%fire%".
                            cmd.Parameters.AddWithValue("@Notes", String.Format("%{0}%", params.Notes))
                        End If
                        ' Count is used as a Boolean, so any nonzero count adds the WHERE clause;
                        ' conditions are joined with And, so a row must pass every filter
                        ' supplied, and with no filters every row qualifies.
                        If searchConditions.Count Then
                            cmd.CommandText += (" WHERE " + Join(searchConditions.ToArray, " And "))
                        End If
                        ' Rows come back oldest action first.
                        cmd.CommandText += " ORDER BY [ActionDate]"

                        result = New List(Of EditHistoryItem)
                        Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                            While Await reader.ReadAsync()
                                ' Each field goes through SafeItem with a Nothing fallback; the
                                ' Title column comes from the TITLE alias of the joined story.
                                Dim editHistoryItem As New EditHistoryItem With {
                                    .TimestampUtc = DatabaseMethods.SafeItem(reader, "ActionDate", Nothing),
                                    .LocationName = DatabaseMethods.SafeItem(reader, "ComputerName", Nothing),
                                    .LoginName = DatabaseMethods.SafeItem(reader, "LoginName", Nothing),
                                    .ItemType = DatabaseMethods.SafeItem(reader, "ItemType", Nothing),
                                    .ItemTitle = DatabaseMethods.SafeItem(reader, "Title", Nothing),
                                    .Notes = DatabaseMethods.SafeItem(reader, "Notes", Nothing)}
                                result.Add(editHistoryItem)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' Rows already read are discarded; only the exception is returned.
                Return New ObjectResult(Of List(Of EditHistoryItem))(ex)
            End Try
            Return New ObjectResult(Of List(Of EditHistoryItem))(result)
        End Function

#End Region

        ''' <summary>
        ''' The connection is not disposed here, and an empty list is returned when the story has no
        ''' audio rows.
        ''' </summary>
        Private Async Function ReadStoryMediaAttachmentsAsync(conn As SqlConnection, storyReference As Integer) As Threading.Tasks.Task(Of List(Of StoryMediaAttachment))
            Dim result As New List(Of StoryMediaAttachment)

            ' first pull in the audio
            Using cmd As New SqlCommand("SELECT * FROM [StoriesAudio] WHERE [StoryReference] = @StoryRef", conn)
                cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    While Await reader.ReadAsync()
                        ' Position and media id fall back to 0 through SafeItem.
                        Dim item As New StoryMediaAttachment() With {
                        .StoryReference = storyReference,
                        .Position = DatabaseMethods.SafeItem(Of Integer)(reader, "Position", 0),
                        .MediaId = DatabaseMethods.SafeItem(Of Integer)(reader, "HDReference", 0)
                    }
                        result.Add(item)
                    End While
                End Using

                ' then get their media information
                If result.Count > 0 Then
                    ' shouldn't happen but could happen if multiple performers faced in at the same time
                    Dim mediaIds As List(Of Integer) = (From i As StoryMediaAttachment In result Select i.MediaId).Distinct().ToList()

                    ' Distinct ids mean one request per media item even when it sits at several
                    ' positions.
                    Dim mediaSearch As ObjectResult(Of MediaItems) = Await MyriadDatabase.Media.ReadItemsAsync(mediaIds, 0, False, MediaItemAdditionalInfoEnum.All)
                    ' If the lookup yields no result, the attachments are still returned, carrying
                    ' only their position and media id.
                    If mediaSearch?.Result IsNot Nothing Then
                        For Each attachment As StoryMediaAttachment In result
                            ' Each attachment scans the returned items for its id; attachments
                            ' with no match keep no media details.
                            Dim mediaItem As MediaItem = (From mi In mediaSearch.Result Where mi.MediaId = attachment.MediaId).FirstOrDefault
                            If mediaItem IsNot Nothing Then
                                attachment.Duration = mediaItem.MediaLength.Length
                                ' The display-as text is preferred when it is non-empty; otherwise
                                ' the item title is used, and artist follows the same rule.
                                attachment.Title = If(mediaItem.DisplayAs > "", mediaItem.DisplayAs, mediaItem.ItemTitle)
                                attachment.Artist = If(mediaItem.DisplayBy > "", mediaItem.DisplayBy, mediaItem.ArtistNames)
                                ' The content check runs immediately before ContentExists is read,
                                ' so MediaExists is true only when that check reports Present.
                                mediaItem.CheckContentExists()
                                attachment.MediaExists = (mediaItem.ContentExists = ContentExistsEnum.Present)
                            End If
                        Next
                    End If
                End If
            End Using

            Return result
        End Function

    End Class

End Namespace
