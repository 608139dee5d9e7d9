' Stores and reads a news source's Twitter/RSS feed list in the TwitterRssFeeds table, returns
' destination categories, and runs timed database upkeep. The write path upserts edited feeds one
' by one, stores any new identity back into the feed's Reference, then deletes the source's rows
' missing from the list. So the delete relies on the references the loop has just assigned.
' Reading returns feeds ordered by Reference. A housekeeping timer refreshes the last-accessed
' stamp and runs housekeeping once more than 120 seconds have passed since the last successful
' stamp.
#Region " Imports "

Imports System.ComponentModel
Imports System.Threading
Imports System.Timers
Imports GaldeLio.Common6
Imports System.IO.Compression
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6
Imports Prism.Events
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture

#End Region

Namespace MyriadNewsDatabaseCore6.Database

Partial Public Class NewsDatabase : Implements INotifyPropertyChanged, INewsDatabase

#Region " Public Methods "

    ''' <summary>
    ''' Makes the stored feeds of a source match the given list. A sourceId of zero or less, or a
    ''' Nothing or empty list, exits before any connection is opened. A failure is logged and
    ''' rethrown, unlike the read method, which reports the failure and returns.
    ''' </summary>
    Public Async Function WriteTwitterRssFeedsAsync(type As TwitterRssInfo.FeedTypeEnum, sourceId As Integer, feeds As List(Of TwitterRssInfo), silentMode As Boolean) As Task

#Region " Logging "

        Const MethodName As String = ""
        ___BRDebug.EnterMethod2(DebugMode.Database, MethodName, "WriteTwitterRssFeedsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase.vb", 1079)

#End Region

        Try

            If sourceId <= 0 Then
                ___BRDebug.Append("Cannot save: SourceId Is 0", DebugMode.Database, DebugIndent.None)
                Exit Function
            End If

            If feeds Is Nothing OrElse Not feeds.Any Then
                ___BRDebug.Append("Cannot save: feeds is empty", DebugMode.Database, DebugIndent.None)
                Exit Function
            End If

            Dim sqlConnection As SqlClient.SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(_DatabaseName, silentMode)

            Using sqlConnection

                Dim sql As String = ""

                ' add or update news item

                For Each feed As TwitterRssInfo In feeds

                    ' Unedited feeds are not written, but their rows survive because their
                    ' Reference still appears in the delete list built below.
                    If feed.IsEdited Then

                        ' The server picks the branch. The UPDATE leaves SourceId and FeedType
                        ' unchanged. The INSERT ends with SELECT SCOPE_IDENTITY(), so the scalar
                        ' call gets the new key.
                        sql = "IF EXISTS(SELECT [Reference] FROM [TwitterRssFeeds] WHERE [Reference] = @Reference)" & vbCrLf & "UPDATE [TwitterRssFeeds] SET Source = @Source, CaptureImages = @CaptureImages, Category = @Category, Priority = @Priority WHERE [Reference] = @Reference" & vbCrLf & "ELSE" & vbCrLf & "INSERT INTO [TwitterRssFeeds] (SourceId, FeedType, Source, CaptureImages, Category, Priority) VALUES (@SourceId, @FeedType, @Source, @CaptureImages, @Category, @Priority); SELECT SCOPE_IDENTITY()"

                        Using sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)

                            sqlCommand.Parameters.AddWithValue("@Source", feed.SourceUri)
                            sqlCommand.Parameters.AddWithValue("@CaptureImages", feed.CaptureImages)
                            sqlCommand.Parameters.AddWithValue("@Category", feed.Category)
                            sqlCommand.Parameters.AddWithValue("@Priority", feed.Priority)
                            sqlCommand.Parameters.AddWithValue("@Reference", feed.Reference)
                            sqlCommand.Parameters.AddWithValue("@SourceId", sourceId)
                            sqlCommand.Parameters.AddWithValue("@FeedType", type)

                            ' A Reference of 0 marks a feed with no row yet. Its new key is
                            ' written back to the feed here, so the delete that follows keeps the
                            ' new row.
                            If feed.Reference = 0 Then
                                feed.Reference = CInt(Await ExecuteScalarRetryAsync(sqlCommand, 5, 250))
                            Else
                                Await ExecuteNonQueryRetryAsync(sqlCommand, 5, 250)
                            End If

                        End Using


                    End If

                Next

                ' Feed references are integers joined straight into the SQL text. For example,
                ' feeds with references 3, 7 (just inserted) and 9 give "NOT IN (3,7,9)". The
                ' condition is on SourceId and this list only.
                sql = "DELETE FROM [TwitterRssFeeds] WHERE SourceId = @SourceId AND [Reference] NOT IN ("
                sql &= Join(feeds.Select(Function(f) CStr(f.Reference)).ToArray(), ",")
                sql &= ")"

                Using sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)

                    sqlCommand.Parameters.AddWithValue("@SourceId", sourceId)

                    Await ExecuteNonQueryRetryAsync(sqlCommand, 5, 250)

                End Using

            End Using

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, MethodName, "WriteTwitterRssFeedsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase.vb", 1143)
        End Try

    End Function

    ''' <summary>
    ''' Reads the feeds of one type that a source captures from, as WriteTwitterRssFeedsAsync keeps
    ''' them. Any failure is reported and gives the feeds read so far, never Nothing.
    ''' </summary>
    Public Async Function ReadTwitterRssFeedsAsync(type As TwitterRssInfo.FeedTypeEnum, sourceId As Integer, silentMode As Boolean) As Task(Of List(Of TwitterRssInfo))
        ___BRDebug.EnterMethod2(DebugMode.Database, $"SourceId:{sourceId}")
        Dim feeds As New List(Of TwitterRssInfo)
        Try
            Using sqlConnection As SqlClient.SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(_DatabaseName, silentMode)
                ' The order by Reference makes the list order stable, and in step with insertion
                ' order for keys assigned by SCOPE_IDENTITY.
                Const sql As String = "SELECT [Reference], [Source], [CaptureImages], [Category], [Priority], [LastValue], [LastRetrievalUtc] FROM [TwitterRssFeeds] WHERE [SourceId] = @SourceId AND [FeedType] = @FeedType ORDER BY [Reference]"
                Using sqlCommand As New SqlClient.SqlCommand(sql, sqlConnection)
                    sqlCommand.Parameters.AddWithValue("@SourceId", sourceId)
                    sqlCommand.Parameters.AddWithValue("@FeedType", type)
                    Using reader = Await sqlCommand.ExecuteReaderAsync()
                        While Await reader.ReadAsync()
                            Dim feed As New TwitterRssInfo With {
                                .Reference = reader.SafeItem(Of Integer)("Reference", 0),
                                .SourceUri = reader.SafeItem("Source", ""),
                                .CaptureImages = reader.SafeItem(Of Boolean)("CaptureImages", False),
                                .Category = reader.SafeItem(Of Integer)("Category", 0),
                                .Priority = reader.SafeItem(Of Integer)("Priority", 0),
                                .LastValue = reader.SafeItem("LastValue", "")}
                            ' When the column is NULL, LastRetrievalDateUtc keeps whatever value
                            ' the new TwitterRssInfo gives it.
                            If Not IsDBNull(reader("LastRetrievalUtc")) Then feed.LastRetrievalDateUtc = CDate(reader("LastRetrievalUtc"))
                            ' As read, the feed has nothing to save.
                            feed.IsEdited = False
                            feeds.Add(feed)
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The error is reported according to silentMode and not rethrown. Feeds added before
            ' the failure are still returned.
            ___BRDebug.ReportError("reading the Twitter/RSS feeds of the News Source", ex, silentMode)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "")
        End Try
        Return feeds
    End Function

    ''' <summary>
    ''' Destinations are the categories of type Destination. The ObjectResult from
    ''' ReadCategoriesAsync is passed through unchanged.
    ''' </summary>
    Public Async Function ReadDestinationsAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.ReadDestinationsAsync

        Return Await ReadCategoriesAsync(CategoryTypeEnum.Destination)

    End Function

#End Region

#Region " Private Methods "

#Region " Database Maintenance "

    Private Async Sub _HouseKeepingTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _HouseKeepingTimer.Elapsed

        ' do not do a lot in this event handler as the timer is waiting on this function to return before tickling again!
        If String.IsNullOrWhiteSpace(_DatabaseConnectionString) = False Then

            ' This measures the time since the last stamp that SetDatabaseLastAccessedAsync
            ' confirmed, not since the last tick.
            Dim ts As TimeSpan = Date.UtcNow - _LastDatabaseAccessedTimerUtc

            ' For example, a stamp at 10:00:00 and a tick at 10:02:01 give 121 seconds, so upkeep
            ' runs. A tick at 10:01:59 does nothing.
            If ts.TotalSeconds > 120 Then

                ' Being an Async Sub, this is not awaited, so the stamp update runs alongside the
                ' housekeeping below. If it fails, the old time stays, and the next tick tries
                ' again.
                UpdateDatabaseLastAccessedAsync(True)

                Await DoHouseKeepingAsync(True)

            End If

        End If

    End Sub

    Private Async Sub UpdateDatabaseLastAccessedAsync(silentMode As Boolean)

        ' Gives text such as "Product v1.2", built from the application's product name and version
        ' string.
        Dim applicationName As String = String.Format("{0} v{1}", ___BRGeneral.GetApplicationProductName(), ___BRGeneral.GetApplicationVersionString())

        ' The time is recorded only when the call reports success, so failed updates keep the
        ' 120-second check open.
        If Await SetDatabaseLastAccessedAsync(_DatabaseConnectionString, 0, Date.UtcNow, applicationName, silentMode) Then
            _LastDatabaseAccessedTimerUtc = Date.UtcNow
        End If

    End Sub


#End Region


#End Region


End Class

End Namespace
