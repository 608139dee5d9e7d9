' Searches the Bulletins table for bulletin summaries, with optional date, title and category
' filters, a chosen sort order and paging. The SQL text is built in a fixed order. Filter
' conditions are collected in a list and joined with AND into one WHERE clause, then ORDER BY and
' the paging clause are appended, and that order must be kept. Each returned row becomes a
' BulletinInfo, and any exception is returned inside a results object instead of being thrown.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.News.Database
Namespace MyriadNewsDatabaseCore6.Database

Partial Public Class NewsDatabase
    Implements INewsDatabase

#Region "Query"

    Public Async Function SearchNewsBulletinsAsync(params As SearchStoriesParams) As Task(Of INewsDatabase.SearchNewsBulletinsResults) Implements INewsDatabase.SearchNewsBulletinsAsync
        Try
            Using connection = Await GetNewDbConnectionAsync()
                Dim results As New INewsDatabase.SearchNewsBulletinsResults With {
                    .Result = New List(Of BulletinInfo)
                }

                ' Each entry is one parenthesised condition. They are only added to the command
                ' after every filter has been checked, so an empty list leaves the query
                ' unfiltered.
                Dim whereConditions As New List(Of String)

                Using dbCommand As SqlCommand = connection.CreateCommand
                    dbCommand.CommandText = "SELECT "

                    dbCommand.CommandText &= " * FROM [Bulletins] "

                    ' Both date bounds are inclusive and either may be omitted. Values are
                    ' converted to UTC before binding, because they are compared with the
                    ' CreatedUtc column.
                    If params.StartDateUtc IsNot Nothing Then
                        whereConditions.Add("([CreatedUtc] >= @StartDate)")
                        dbCommand.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value.ToUniversalTime)
                    End If

                    If params.EndDateUtc IsNot Nothing Then
                        whereConditions.Add("([CreatedUtc] <= @EndDate)")
                        dbCommand.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value.ToUniversalTime)
                    End If


                    If Not String.IsNullOrWhiteSpace(params.SearchQuery) Then
                        ' Having no flags set is treated the same as the Title flag, so a plain
                        ' query searches titles.
                        If params.SearchFlags = SearchFlagsEnum.None OrElse params.SearchFlags.HasFlag(SearchFlagsEnum.Title) Then
                            whereConditions.Add("([Title] LIKE @Query)")
                        End If

                        ' Wrapping the text in % gives a substring match: a query of news becomes
                        ' %news%.
                        dbCommand.Parameters.AddWithValue("@Query", "%" & params.SearchQuery & "%")
                    End If

                    If params.Category > 0 Then
                        Dim categories As New List(Of Integer)
                        Dim category As Category = Nothing
                        ' The configured root categories are placed under an empty parent so that
                        ' FindCategory can search the whole tree from one node. The category
                        ' variable stays Nothing unless a match is found.
                        Dim treeViewItem As New Category()

                        treeViewItem.Categories.AddRange(DatabaseSettings.BulletinCategories)
                        FindCategory(params.Category, treeViewItem, category)

                        If category IsNot Nothing Then
                            GetDescendantCategories(category, categories)
                        End If

                        ' If nothing was gathered, for example when the id is not in the
                        ' configured tree, the filter falls back to the requested id alone.
                        If categories.Count = 0 Then
                            categories.Add(params.Category)
                        End If

                        ' Ids are written inline with invariant formatting, so ids 3, 7 and 9 give
                        ' ([Category] IN (3,7,9)).
                        whereConditions.Add($"([Category] IN ({Join(categories.Select(Function(c) c.ToInvariantString()).ToArray(), ",")}))")
                    End If

                    If whereConditions.Count > 0 Then
                        dbCommand.CommandText &= " WHERE " & Join(whereConditions.ToArray(), " AND ")
                    End If

                    Select Case params.SortOrder
                        Case SortOrderEnum.CreatedOldestFirst
                            dbCommand.CommandText &= " ORDER BY [CreatedUtc] ASC"
                        ' Unknown sorts newest first, the same as CreatedNewestFirst.
                        Case SortOrderEnum.CreatedNewestFirst, SortOrderEnum.Unknown
                            dbCommand.CommandText &= " ORDER BY [CreatedUtc] DESC"
                        Case SortOrderEnum.LastModifiedOldestFirst
                            dbCommand.CommandText &= " ORDER BY [LastModifiedUtc] ASC"
                        Case SortOrderEnum.LastModifiedNewestFirst
                            dbCommand.CommandText &= " ORDER BY [LastModifiedUtc] DESC"
                        Case SortOrderEnum.Alphabetical
                            dbCommand.CommandText &= " ORDER BY [Title] ASC"
                    End Select

                    If params.MaxResults > 0 Then

                        ' One row beyond MaxResults is fetched so the method can tell whether
                        ' another page exists without a separate count query. OFFSET and FETCH are
                        ' only valid after an ORDER BY, which the sort step above adds.
                        dbCommand.CommandText &= " OFFSET @Offset ROWS FETCH NEXT (@MaxResults+1) ROWS ONLY"
                        dbCommand.Parameters.AddWithValue("@MaxResults", params.MaxResults)
                        dbCommand.Parameters.AddWithValue("@Offset", params.ResultsStartOffset)
                    End If

                    Using reader = Await dbCommand.ExecuteReaderRetryAsync(5, 250)
                        While Await reader.ReadAsync
                            Dim item As New BulletinInfo() With {
                                .Reference = DatabaseMethods.SafeItem(Of Integer)(reader, "Reference", 0),
                                .Category = DatabaseMethods.SafeItem(Of Integer)(reader, "Category", 0),
                                .Title = DatabaseMethods.SafeItem(reader, "Title", Nothing),
                                .CreatedDateUtc = DatabaseMethods.SafeItem(reader, "CreatedUtc", Nothing),
                                .LastModifiedDateUtc = DatabaseMethods.SafeItem(reader, "LastModifiedUtc", Nothing),
                                .IsLocked = DatabaseMethods.SafeItem(Of Boolean)(reader, "Locked", False)
                            }

                            results.Result.Add(item)
                        End While
                    End Using

                    If params.MaxResults > 0 Then
                        results.ResultsStartOffset = params.ResultsStartOffset

                        ' With MaxResults 20, up to 21 rows are fetched. If 21 arrive, the extra
                        ' row is dropped and MoreResultsAvailable is set; 20 or fewer rows leave
                        ' the flag unset.
                        If results.Result.Count > params.MaxResults Then
                            results.Result.Remove(results.Result.Last)
                            results.MoreResultsAvailable = True
                        End If
                    End If


                End Using

                Return results
            End Using
        Catch ex As Exception
            ' Errors, including connection failures, are returned inside the result rather than
            ' thrown, so callers must check it.
            Return New INewsDatabase.SearchNewsBulletinsResults(ex)
        End Try
    End Function

#End Region


End Class
End Namespace
