' Loads the news database settings and searches the bulletins table. ReadDatabaseSettingsAsync
' reads the settings, attaches the HTML template files and caches the result in _DatabaseSettings,
' or clears that cache if either step throws. SearchNewsBulletinsAsync builds one SELECT over
' [Bulletins] from optional date, title-text and category filters joined with AND, then adds
' ordering and optional paging. It reads each row into a BulletinInfo and detects further pages by
' fetching one row beyond the page size. Search failures come back inside the result object
' instead of being thrown.
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports SearchNewsStoriesResults = GaldeLio.MyriadDatabaseCore6.News.Database.INewsDatabase.SearchNewsStoriesResults
Imports SearchNewsBulletinsResults = GaldeLio.MyriadDatabaseCore6.News.Database.INewsDatabase.SearchNewsBulletinsResults
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase, INewsSr6, INotifyPropertyChanged

#Region "Database settings"
#Region "Methods"
    ''' <summary>
    ''' Any exception from either read leaves the cached settings as Nothing, and the returned
    ''' ObjectResult is built from that Nothing without the exception.
    ''' </summary>
    Public Async Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings)) Implements INewsDatabase.ReadDatabaseSettingsAsync
        Try
            Dim settings As NewsDatabaseSettings = Await ReadDatabaseSettingsInternalAsync()
            ' Template files are attached before caching, so _DatabaseSettings is only replaced
            ' once both reads have succeeded.
            settings.HtmlTemplateFiles = ReadHtmlTemplateFiles(True)
            _DatabaseSettings = settings
        Catch ex As Exception
            _DatabaseSettings = Nothing
        End Try
        Return New ObjectResult(Of NewsDatabaseSettings)(_DatabaseSettings)
    End Function
#End Region
#End Region

#Region "Search"
    Public Async Function SearchNewsBulletinsAsync(ByVal params As SearchStoriesParams) As Task(Of SearchNewsBulletinsResults) Implements INewsDatabase.SearchNewsBulletinsAsync
        Try
            Using con = Await GetNewDbConnectionAsync()
                Dim ret As New SearchNewsBulletinsResults With {.Result = New List(Of Bulletins.BulletinInfo)}
                Dim conditions As New List(Of String)
                Using cmd = con.CreateCommand
                    cmd.CommandText = "SELECT "
                    cmd.CommandText &= " * FROM [Bulletins] "
                    If params.StartDateUtc IsNot Nothing Then
                        conditions.Add("([Created] >= @StartDate)")
                        cmd.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value)
                    End If
                    If params.EndDateUtc IsNot Nothing Then
                        conditions.Add("([Created] <= @EndDate)")
                        cmd.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value)
                    End If
                    If Not String.IsNullOrWhiteSpace(params.SearchQuery) Then
                        ' A SearchFlags value of 0 defaults to a title search. If flags are set
                        ' but exclude Title, @Query is still added but no condition refers to it,
                        ' so the text does not filter anything.
                        If params.SearchFlags = 0 OrElse (params.SearchFlags And SearchFlagsEnum.Title) <> 0 Then
                            conditions.Add("([Title] LIKE @Query)")
                        End If
                        ' Surrounding the text with % gives a substring match, e.g. "rain" becomes
                        ' "%rain%".
                        cmd.Parameters.AddWithValue("@Query", "%" & params.SearchQuery & "%")
                    End If
                    'Does the search include any categories?
                    If params.Category > 0 Then
                        Dim ids As New List(Of Integer)
                        Dim cat As Category = Nothing
                        'Get the parent category
                        Dim search As New Category
                        ' Wrapping the top-level bulletin categories in a new Category lets
                        ' FindCategory start its lookup from a single node.
                        search.Categories.AddRange(_BulletinCategories)
                        FindCategory(params.Category, search, cat)
                        'Find all child categories under this one
                        If cat IsNot Nothing Then
                            GetDescendantCategories(cat, ids)
                        End If
                        ' If nothing was collected, because the category was not found or no ids
                        ' were gathered, the filter falls back to the requested id alone.
                        If ids.Count = 0 Then
                            ids.Add(params.Category)
                        End If
                        ' The ids are integers formatted with the invariant culture and written
                        ' into the SQL directly rather than as parameters, e.g. ids 3 and 7 give
                        ' "([Category] IN (3,7))".
                        conditions.Add(String.Format("([Category] IN ({0}))", Join(ids.Select(Function(c) c.ToInvariantString).ToArray, ",")))
                    End If
                    'If there are any conditions or exclusions then add them to the query
                    If conditions.Count Then
                        ' With date and title filters, for example, this appends " WHERE
                        ' ([Created] >= @StartDate) AND ([Title] LIKE @Query)".
                        cmd.CommandText &= " WHERE " & Join(conditions.ToArray, " AND ")
                    End If
                    ' PresentationEnd shares the newest-first order. Any other value adds no ORDER
                    ' BY.
                    Select Case params.SortOrder
                        Case SortOrderEnum.CreatedAsc
                            cmd.CommandText &= " ORDER BY [Created] ASC"
                        Case SortOrderEnum.CreatedDsc, SortOrderEnum.PresentationEnd
                            cmd.CommandText &= " ORDER BY [Created] DESC"
                        Case SortOrderEnum.ModifiedAsc
                            cmd.CommandText &= " ORDER BY [LastModified] ASC"
                        Case SortOrderEnum.ModifiedDsc
                            cmd.CommandText &= " ORDER BY [LastModified] DESC"
                        Case SortOrderEnum.HeadlineAsc
                            cmd.CommandText &= " ORDER BY [Title] ASC"
                    End Select
                    ' SQL Server accepts OFFSET/FETCH only after an ORDER BY, so paging depends on
                    ' the sort order having added one.
                    If params.MaxResults > 0 Then
                        ' One extra row is requested to detect another page. With MaxResults 20
                        ' and offset 40, up to 21 rows starting at row 41 are read, and a 21st row
                        ' means more exist.
                        cmd.CommandText &= " OFFSET @Offset ROWS FETCH NEXT (@MaxResults+1) ROWS ONLY"
                        cmd.Parameters.AddWithValue("@MaxResults", params.MaxResults)
                        cmd.Parameters.AddWithValue("@Offset", params.ResultsStartOffset)
                    End If
                    Using reader = Await cmd.ExecuteReaderRetryAsync(5, 250)
                        Do While Await reader.ReadAsync
                            Dim story As New Bulletins.BulletinInfo With {.Reference = reader.SafeItem("Reference", 0),
                                                                .Category = reader.SafeItem("Category", 0),
                                                                .Title = reader.SafeItem("Title", Nothing),
                                                                .CreatedDateUtc = CDate(reader.SafeItem("Created", Nothing)),
                                                                .LastModifiedDateUtc = CDate(reader.SafeItem("LastModified", Nothing)),
                                                                .IsLocked = reader.SafeItem("Locked", False)}
                            ret.Result.Add(story)
                        Loop
                    End Using
                    If params.MaxResults > 0 Then
                        ret.ResultsStartOffset = params.ResultsStartOffset
                        ' Only the surplus row is dropped, so the page holds exactly MaxResults
                        ' items and the flag tells the caller to request the next offset.
                        If ret.Result.Count > params.MaxResults Then
                            'Remove only the last item
                            ret.Result.Remove(ret.Result.Last)
                            ret.MoreResultsAvailable = True
                        End If
                    End If
                End Using
                Return ret
            End Using
        Catch ex As Exception
            ' The exception is carried in the result, so callers must inspect the result object
            ' rather than catch.
            Return New SearchNewsBulletinsResults(ex)
        End Try
    End Function
#End Region


End Class
End Namespace
