Imports System.Data.SqlClient
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Helpers
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Helpers

Namespace MyriadNewsDatabaseCore6.Database

    Partial Public Class NewsDatabase
        Implements INewsDatabase

#Region "Private Methods"

        ''' <summary>
        ''' For the provided category, delete all bulletins that have a creation date
        ''' older than the permitted kill timeout.
        ''' </summary>
        ''' <param name="category">The category for which to kill all bulletins.</param>
        ''' <remarks></remarks>
        Private Async Function DoHouseKeepingBulletinCategoryAsync(
                ByVal category As Category) As Task

            ' This also stops the recursion when a subcategory entry is Nothing.
            If category Is Nothing Then Return

            'Purge all expired Bulletins - use the Kill Hours setting!
            If category.KillHours > 0 Then

                RaiseEvent HouseKeepingCategory(
                    Me, 
                    New HousekeepingEventArgs(
                        NewsItemTypeEnum.Bulletin, 
                        category.Reference, 
                        "Purging Bulletins", 
                        Nothing))

                Dim SQL = "SELECT Reference FROM [Bulletins] WHERE [Category] = @Category AND " &
                          "(CreatedUtc < @BulletinExpiryUtc)"

                Try
                    Using connection = Await GetNewDbConnectionAsync()
                        Using command As New SqlCommand(SQL, connection)
                            command.Parameters.AddWithValue("@Category", category.Reference)
                            ' The cutoff is the current UTC time minus KillHours. For example,
                            ' with KillHours of 48 at 12:00 UTC, rows created before 12:00 UTC two
                            ' days earlier are selected.
                            command.Parameters.AddWithValue("@BulletinExpiryUtc", _
                                                            DateTime.SpecifyKind(
                                                                DateAdd(DateInterval.Hour, 
                                                                        category.KillHours * - 1, 
                                                                        DateTime.UtcNow), 
                                                                DateTimeKind.Utc))

                            Using result As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)

                                'Remove any Bulletins that have run past their kill time.
                                Dim counter As Integer

                                Do While Await result.ReadAsync

                                    counter += 1
                                    ' Progress is raised on every tenth deletion. With 25 expired
                                    ' bulletins, events go out at 10 and 20, and nothing reports
                                    ' the last 5.
                                    If counter Mod 10 = 0 Then
                                        RaiseEvent HouseKeepingCategory(
                                            Me, 
                                            New HousekeepingEventArgs(
                                                NewsItemTypeEnum.Bulletin, 
                                                category.Reference,
                                                $"Purged {counter.ToInvariantString} Bulletins", 
                                                Nothing))
                                    End If

                                    'NOTE: We can't archive these items - just delete them. An added problem is that
                                    'we delete all the linked data too but with the collapse of the previous archive
                                    'area we can look at bulletin re-archiving in a secondary release of the software.
                                    Await DeleteBulletinAsync(DatabaseMethods.SafeItem(Of Integer)(result, "Reference", 0))

                                Loop

                            End Using
                        End Using
                    End Using
                    
                Catch ex As Exception
                    ___BRDebug.AppendException2(ex)
                    ' The event carries the exception, so listeners can tell a failure from the
                    ' opening progress event. Any rows left unread in this category are skipped
                    ' until the next run.
                    RaiseEvent HouseKeepingCategory(
                        Me, 
                        New HousekeepingEventArgs(
                            NewsItemTypeEnum.Bulletin, 
                            category.Reference, 
                            "Purging Bulletins", 
                            ex))
                End Try
            End If

            If category.ArchiveHours > 0 Then
            End If

            ' Subcategories are processed depth-first after the parent. This happens even when the
            ' parent has KillHours of zero or its purge threw, because the catch above does not
            ' rethrow.
            For Each cat In category.Categories
                Await DoHouseKeepingBulletinCategoryAsync(cat)
            Next
        End Function

        ''' <summary>
        ''' Processes audio archival of stories
        ''' </summary>
        ''' <param name="storyReference">Story to match</param>
        ''' <param name="mediaIds">Audio to process</param>
        ''' <param name="silentMode">Silent operation mode</param>
        Public Async Function ArchiveAudioAsync(ByVal storyReference As Integer,
                                                ByVal mediaIds As List(Of Integer),
                                                ByVal silentMode As Boolean) As Task _
            Implements INewsDatabase.ArchiveAudioAsync

            ' A Nothing or empty list does nothing.
            If mediaIds IsNot Nothing AndAlso mediaIds.Any Then
                For Each mediaId In mediaIds

                    ' Ids of zero or below are never treated as media and are skipped.
                    If mediaId <= 0 Then Continue For

                    'Is the Original Media Id already within the archive range?
                    If IsInRange(
                        mediaId,
                        DatabaseSettings.ArchiveAudioRangeStart,
                        DatabaseSettings.ArchiveAudioRangeEnd) Then
                        'All good!
                        Continue For
                    Else
                        'Find a spare Archive position
                        Dim archiveId = MyriadDatabase.Media.ReadFirstAvailableId(
                            DatabaseSettings.ArchiveAudioRangeStart, silentMode)

                        ' A zero, or any id past the range end, counts as no free archive slot,
                        ' and the item stays where it is.
                        If archiveId = 0 OrElse archiveId > DatabaseSettings.ArchiveAudioRangeEnd Then
                            'Check we have archive id available???
                            If silentMode Then
                                ' The message includes the archive id that was found, which may be
                                ' zero.
                                Const msg As String = "Could not move Media Id {0} to {1} - no empty items " &
                                                      "in Archive Range {2} to {3}"
                                Const level = DebugMode.WarningContinue
                                Dim message = String.Format(
                                    msg,
                                    mediaId,
                                    archiveId,
                                    DatabaseSettings.ArchiveAudioRangeStart.ToInvariantString,
                                    DatabaseSettings.ArchiveAudioRangeEnd.ToInvariantString)
                                ___BRDebug.Append2(level, message)
                                Continue For
                            Else
                                ' Without silent mode the user is only warned. The media is not
                                ' moved and the story link is not changed.
                                MessageBox.Show(
                                    "There are no free Media items available in the Archive " &
                                    "Audio Range for it to be moved to so you should manually " &
                                    "move this as soon as possible.",
                                    ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                Continue For
                            End If
                        End If

                        'Ask if we can move it to the archive area.
                        If silentMode OrElse
                           MessageBox.Show(
                               $"Do you want Media Item {mediaId.ToInvariantString} to be moved to " &
                               $"Media ID {archiveId.ToInvariantString} in the Archive Audio area?",
                               ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo,
                               MessageBoxImage.Question) = MessageBoxResult.Yes Then

                            ' Passing silentMode means the move reports its own problems in the
                            ' same way as this method.
                            Dim moved As Boolean = Await MyriadDatabase.Media.MoveItemAsync(
                                mediaId, archiveId, Nothing, silentMode)

                            Dim message As String =
                                $"Story Media archived ({mediaId.ToInvariantString} to {archiveId.ToInvariantString})"

                            ' On success the history entry is keyed by the old media id, not the
                            ' new archive id.
                            If moved Then

                                'NOTE: edit the Media History based on MEDIA ID AREA!
                                Await AddToEditHistoryAsync(
                                    NewsItemTypeEnum.StoryMedia, mediaId, DateTime.UtcNow, message)
                            Else
                                ___BRDebug.Append2(DebugMode.WarningContinue, message)
                                Continue For
                            End If

                            'At this point we have copied all to archive legitimately and deleted the source
                            'media item so we can update the MediaId in StoryMedia to the new archive id
                            Dim SQL = "UPDATE [StoryMedia] SET [MediaId] = @NewMediaId WHERE " &
                                      "[StoryReference] = @StoryRef AND [MediaId] = @OldMediaId"

                            ' Only rows for this story that still point at the old id are changed,
                            ' so other stories that link the same media keep their links. If the
                            ' story links the same media more than once, every one of those rows
                            ' is updated.
                            Try
                                Using connection = Await GetNewDbConnectionAsync()
                                    Using command As New SqlCommand(SQL, connection)

                                        command.Parameters.AddWithValue("@StoryRef", storyReference)
                                        command.Parameters.AddWithValue("@NewMediaId", archiveId)
                                        command.Parameters.AddWithValue("@OldMediaId", mediaId)

                                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)

                                    End Using
                                End Using

                                Dim updateMessage =
                                    $"Update StoryMedia with new MediaId {archiveId.ToInvariantString} " &
                                    $"from {mediaId.ToInvariantString} for Story Reference " &
                                    $"{storyReference.ToInvariantString}"

                                ' This line is reached only when the UPDATE did not throw.
                                ___BRDebug.Append2(DebugMode.WarningContinue, updateMessage)
                            Catch ex As Exception
                                ___BRDebug.AppendException2(ex)
                            End Try
                        End If
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Send stats when the program loads... this will immediately capture
        ''' a StartUp event too as that is specified. You can send additional
        ''' custom data too if you wish.
        ''' </summary>
        ''' <param name="sharedProps">The additional properties to send</param>
        ''' <param name="silentMode">The silent mode state</param>
        ''' <remarks></remarks>
        Public Async Sub SendDatabaseStatisticsAsync(sharedProps As Dictionary(Of String, String),
                                                     silentMode As Boolean) _
            Implements INewsDatabase.SendDatabaseStatisticsAsync

            ' Without an initialised metrics service, no database connection is opened.
            If Not Metrics.IsInitialized Then Return

            ' The measured duration includes opening the connection and running the count query.
            Dim timer As Stopwatch = Stopwatch.StartNew

            ' Get shared properties and define if we need to...
            If sharedProps Is Nothing Then sharedProps = New Dictionary(Of String, String)()

            ' The copy means the caller's dictionary is never changed by this method.
            Dim sp As Dictionary(Of String, String) =
                    New Dictionary(Of String, String)(sharedProps)

            Try
                Using conn = GetNewDbConnection()

                    Dim fp = New Dictionary(Of String, Double)()

                    'Define what we want to send us as anonymous maths.
                    Try
                        ' A failed count is reported on its own and the load duration is still
                        ' tracked. If opening the connection fails, the outer catch runs instead
                        ' and no duration is sent.
                        Using cmd = New SqlCommand("SELECT count([Reference]) FROM [Stories]", conn)
                            Dim result = Await cmd.ExecuteScalarAsync
                            ' The count comes back as an object and is converted to Double to
                            ' match the value type of the metrics dictionary.
                            fp.Add("storyCount", CDbl(result))
                        End Using
                    Catch ex As Exception
                        'Report via the sent error channel.
                        ___BRDebug.ReportError("reading basic database Story statistics", ex, silentMode)
                    End Try
                End Using

                'Send to metrics system
                MetricsWatcher.TrackMetric(
                    "StatisticsLoadDuration", timer.ElapsedMilliseconds, Nothing)
            Catch ex As Exception
                'oh dear.... knackers.
                ___BRDebug.ReportError(
                    "opening the database to gather database statistics", ex, silentMode)
            End Try
        End Sub


#End Region

    End Class

End Namespace
