' Searches the Stories table by building one SQL query from the search parameters, reads each
' matching row into a StoryInfo and returns the list wrapped in a results object. Date, text,
' category and priority filters are each gathered as separate conditions and joined with AND, then
' ordering and paging clauses are appended in that order. When paging is requested, one row more
' than asked for is fetched so the caller can be told whether another page exists. Any exception
' is caught and returned inside the results object instead of being thrown.
#Region " Imports "

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Transactions
Imports System.Web
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Categories
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Levels
Imports GaldeLio.MyriadDatabaseCore6.News.Media
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6


#End Region

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4

    Partial Public Class MyriadNewsDatabase4
        Implements INewsDatabase, INewsSr6

#Region " Methods "

        ''' <summary>
        ''' Returns an empty Result list when nothing matches, and a results object built from
        ''' Nothing and the error message when anything throws.
        ''' </summary>
        Public Async Function SearchStoriesAsync(ByVal params As SearchStoriesParams) As Task(Of INewsDatabase.SearchNewsStoriesResults) Implements INewsDatabase.SearchStoriesAsync
            Try
                Console.WriteLine($"{Now} SearchStories: ResultsStartOffset:{params.ResultsStartOffset}, MaxResults: {params.MaxResults}")

                Using cnn = Await GetNewDbConnectionAsync()

                    Dim results As INewsDatabase.SearchNewsStoriesResults = Nothing

                    Using cmd = cnn.CreateCommand()
                        cmd.Connection = cnn

                        cmd.CommandText = "SELECT "
                        ' The correlated subquery joins every StoriesAudio.HDReference for the
                        ' story into one string, and STUFF removes the leading comma, so
                        ' references 12 and 34 yield a Media value of "12,34" and a story with no
                        ' audio yields NULL.
                        cmd.CommandText &= "Stories.Reference, Stories.Guid, Stories.Author, Stories.ApprovedBy, Stories.Used, Stories.Title, Stories.Category, Stories.HasHighlightWords, Stories.Priority, Stories.Created, Stories.LastModified, Stories.Flags, 
        STUFF((SELECT ',' + StoriesAudio.HDReference 
				FROM StoriesAudio 
				WHERE StoryReference=Stories.Reference 
				FOR XML PATH('')),1,1,'') Media
            FROM Stories"

                        ' Each entry is one bracketed condition, and the entries are later joined
                        ' with " And ", so every filter added here narrows the result further.
                        Dim queryParams As New List(Of String)

                        If params.StartDateUtc IsNot Nothing Then
                            queryParams.Add("([Created] >= @StartDate)")
                            cmd.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value)
                        End If

                        If params.EndDateUtc IsNot Nothing Then
                            queryParams.Add("([Created] <= @EndDate)")
                            cmd.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value)
                        End If

                        If Not String.IsNullOrWhiteSpace(params.SearchQuery) Then
                            Dim text = ""

                            ' A SearchFlags of None searches all four columns, while any other
                            ' value adds only the columns whose bits are set, and the chosen
                            ' columns are combined with OR.
                            If params.SearchFlags = SearchFlagsEnum.None OrElse params.SearchFlags And SearchFlagsEnum.Title Then
                                text &= "([Title] Like @Query) Or "
                            End If
                            If params.SearchFlags = SearchFlagsEnum.None OrElse params.SearchFlags And SearchFlagsEnum.All_Journalists Then
                                text &= "([Author] Like @Query) Or "
                            End If
                            If params.SearchFlags = SearchFlagsEnum.None OrElse params.SearchFlags And SearchFlagsEnum.Approved_By Then
                                text &= "([ApprovedBy] Like @Query) Or "
                            End If
                            If params.SearchFlags = SearchFlagsEnum.None OrElse params.SearchFlags And SearchFlagsEnum.Body Then
                                text &= "([Body] Like @Query) Or "
                            End If

                            ' Drops the trailing " Or " and wraps the rest, so Title plus Body
                            ' gives "(([Title] Like @Query) Or ([Body] Like @Query))".
                            text = $"({text.Substring(0, text.Length - " Or ".Length)})"
                            queryParams.Add(text)

                            ' Surrounding the text with % makes each LIKE test a contains-match
                            ' anywhere in the column.
                            cmd.Parameters.AddWithValue("@Query", $"%{params.SearchQuery}%")
                        End If

                        If params.Category > 0 Then
                            Dim categories As New List(Of Integer)
                            Dim cat As Category = Nothing
                            ' A throwaway parent holding the top-level story categories lets
                            ' FindCategory search the whole tree from one starting node, and cat
                            ' receives the match.
                            Dim catCat As New Category

                            catCat.Categories.AddRange(_StoryCategories)
                            FindCategory(params.Category, catCat, cat)

                            If cat IsNot Nothing Then
                                GetDescendantCategories(cat, categories)
                            End If

                            ' When the requested category is not found or produced no descendants,
                            ' the filter falls back to that ID alone, so Category 15 gives
                            ' "([Category] IN (15))".
                            If categories.Count = 0 Then
                                categories.Add(params.Category)

                            End If

                            ' The IDs are integers formatted with the invariant culture and
                            ' written straight into the SQL, so descendants 15, 16 and 17 give
                            ' "([Category] IN (15,16,17))".
                            queryParams.Add($"([Category] IN ({Join(categories.Select(Function(c) ToInvariantString(c)).ToArray(), ",")}))")
                        End If

                        ' Stories in category 900 are left out of every search except one that
                        ' asks for category 900 itself.
                        If params.Category <> 900 Then
                            queryParams.Add($"([Category] <> {CStr(900)})")
                        End If


                        If params.Priority > 0 Then
                            queryParams.Add($"([Priority] = @Prior)")

                            cmd.Parameters.AddWithValue("@Prior", params.Priority)
                        End If

                        ' With a start date and a priority set, this appends " WHERE ([Created] >=
                        ' @StartDate) And ([Priority] = @Prior)", and with no filters no WHERE
                        ' clause is added.
                        If queryParams.Count > 0 Then cmd.CommandText &= " WHERE " & Join(queryParams.ToArray(), " And ")

                        ' A SortOrder not listed here appends no ORDER BY.
                        Select Case params.SortOrder
                            Case SortOrderEnum.CreatedAsc
                                cmd.CommandText &= " ORDER BY [Created] ASC"
                            Case SortOrderEnum.CreatedDesc
                                cmd.CommandText &= " ORDER BY [Created] DESC"
                            Case SortOrderEnum.LastModifiedAsc
                                cmd.CommandText &= " ORDER BY [LastModified] ASC"
                            Case SortOrderEnum.LastModifiedDesc
                                cmd.CommandText &= " ORDER BY [LastModified] DESC"
                            Case SortOrderEnum.TitleAsc
                                cmd.CommandText &= " ORDER BY [Title] ASC"
                            Case SortOrderEnum.PriorityDesc
                                cmd.CommandText &= " ORDER BY [Priority] DESC,[Created] DESC"
                        End Select

                        ' Asks for one row beyond the page size, so MaxResults 20 with offset 40
                        ' requests rows 41 to 61, and the extra row only signals that more exist.
                        If params.MaxResults > 0 Then
                            cmd.CommandText &= " OFFSET @Offset  ROWS FETCH NEXT (@MaxResults+1) ROWS ONLY"
                            cmd.Parameters.AddWithValue("@MaxResults", params.MaxResults)
                            cmd.Parameters.AddWithValue("@Offset", params.ResultsStartOffset)
                        End If

                        results = New INewsDatabase.SearchNewsStoriesResults() With {
                            .Result = New List(Of StoryInfo)
                        }

                        ' The reader is obtained through the retry helper with the arguments 5 and
                        ' 250.
                        Using rdr = Await ExecuteReaderRetryAsync(cmd, 5, 250)

                            Do While Await rdr.ReadAsync()

                                Dim si As New StoryInfo With {
                                    .GUID = SafeItem(Of Guid)(rdr, "Guid", Guid.Empty),
                                    .Author = SafeItem(Of String)(rdr, "Author", Nothing),
                                    .ApprovedBy = SafeItem(Of String)(rdr, "ApprovedBy", Nothing),
                                    .Used = SafeItem(Of String)(rdr, "Used", Nothing),
                                    .Title = SafeItem(Of String)(rdr, "Title", Nothing),
                                    .Reference = SafeItem(Of Integer)(rdr, "Reference", Nothing),
                                    .HasHighlightWords = SafeItem(Of Boolean)(rdr, "HasHighlightWords", Nothing),
                                    .Category = SafeItem(Of Integer)(rdr, "Category", Nothing),
                                    .Priority = SafeItem(Of Integer)(rdr, "Priority", Nothing),
                                    .CreatedDateUtc = SafeItem(Of Date)(rdr, "Created", Nothing),
                                    .LastModifiedDateUtc = SafeItem(Of Date)(rdr, "LastModified", Nothing),
                                    .Flags = SafeItem(Of Integer)(rdr, "Flags", 0)
                                }

                                Dim media As String = SafeItem(Of String)(rdr, "Media", Nothing)

                                ' In Visual Basic a Nothing string compares as empty, so this is
                                ' false for both NULL and empty Media values and MediaAttachments
                                ' stays unset for such stories.
                                If media > "" Then
                                    si.MediaAttachments = New List(Of StoryMediaAttachment)

                                    For Each m In Split(media, ",")
                                        ' Val returns 0 for text that does not start with a
                                        ' number, so blank or non-numeric entries are skipped
                                        ' rather than added as attachment 0.
                                        If Val(m) > 0 Then
                                            si.MediaAttachments.Add(New StoryMediaAttachment With {.MediaId = CInt(Val(m))})
                                        End If
                                    Next
                                End If

                                ' Stories loaded from the database start out as unedited.
                                si.IsEdited = False

                                results.Result.Add(si)

                            Loop

                        End Using

                        ' The offset and the more-results flag are set only for paged searches; 21
                        ' rows returned for MaxResults 20 drops the 21st and sets
                        ' MoreResultsAvailable, while 20 or fewer leaves the flag unset.
                        If params.MaxResults > 0 Then
                            results.ResultsStartOffset = params.ResultsStartOffset
                            If results.Result.Count > params.MaxResults Then
                                results.Result.Remove(results.Result.Last)
                                results.MoreResultsAvailable = True
                            End If
                        End If

                    End Using

                    Return results

                End Using

            Catch ex As Exception
                ' Callers learn of a failure through the returned object, since this method does
                ' not rethrow.
                Return New INewsDatabase.SearchNewsStoriesResults(Nothing, ex.Message)
            End Try
        End Function

#End Region

    End Class

End Namespace
