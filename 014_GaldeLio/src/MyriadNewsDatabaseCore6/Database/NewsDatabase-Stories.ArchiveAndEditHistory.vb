' Archives a news story by moving its eligible audio attachments into the archive audio ID range,
' saving it under category 900 and logging an edit-history entry. It also searches the edit
' history, with story titles joined in. Archiving records an undo step for each successful media
' move and replays those steps if the story write returns a zero reference, so the history entry
' is written only after a successful save. The search builds a parameterized SQL query from
' whichever filters are set and maps each row to an EditHistoryItem. Both methods report failure
' through result objects instead of throwing.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel.Channels
Imports GaldeLio.Common6
Imports DebugMode = GaldeLio.Common6.___BRDebug
Imports GaldeLio.Common6.MediaDirectoryMethods
Imports GaldeLio.Common6.StringManipulation
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.Enums
Imports GaldeLio.MyriadDatabaseCore6.Media.Mpeg7
Imports GaldeLio.MyriadDatabaseCore6.Media.SearchParams
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6.Plugin.Enums
Imports GaldeLio.MyriadMediaEngineCore6.Plugin.Parameters
Imports GaldeLio.MyriadMediaEngineCore6.Plugin.Results

Namespace MyriadNewsDatabaseCore6.Database
    Partial Public Class NewsDatabase
        Implements INotifyPropertyChanged, MyriadDatabaseCore6.News.Database.INewsDatabase


#Region "Story"
        ''' <summary>
        ''' Returns True both when the story is archived here and when it was already in the archive
        ''' category, and a failed BooleanResult otherwise.
        ''' </summary>
        Public Async Function ArchiveStoryAsync(reference As Integer) As Task(Of BooleanResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.ArchiveStoryAsync
            DebugMode.EnterMethod2($"Reference: {reference}")

            ' Zero and negative references are rejected before any database access.
            If reference <= 0 Then
                DebugMode.ExitMethod2("Invalid Story reference")
                Return New BooleanResult(False, "Invalid Story reference")
            End If

            Try

                Dim StoryResult = Await ReadStoryAsync(reference)
                ' The null-conditional covers both a missing result wrapper and a missing story,
                ' and the read result is wrapped so its failure details are passed back to the
                ' caller.
                If StoryResult?.Result Is Nothing Then
                    DebugMode.ExitMethod2("Failed to read story from database")
                    Return New BooleanResult(StoryResult)
                End If
                ' Category 900 is the archive category, so a second call returns True without
                ' moving media again or adding another history entry.
                If StoryResult.Result.Category = 900 Then
                    DebugMode.ExitMethod2("Already in Archive Category")
                    Return New BooleanResult(True)
                End If

                'move story media into archive directory
                StoryResult.Result.Category = 900
                Using Connection = Await GetNewDbConnectionAsync()
                    ' Each entry undoes one successful move by moving the media from its new ID
                    ' back to its old one.
                    Dim RollbackMoves As New List(Of Func(Of Task))
                    If StoryResult?.Result?.MediaAttachments IsNot Nothing AndAlso StoryResult.Result.MediaAttachments.Count > 0 Then
                        For Each Attachment In StoryResult.Result.MediaAttachments

                            'check type of media
                            If Not If(CanAutoAlterAudio(Attachment.MediaId)?.Result, False) Then Continue For

                            ' The search for a free ID starts at the archive range start, and the
                            ' range check below rejects an ID past the end; e.g. with a range of
                            ' 50000 to 59999, a first free ID of 60000 leaves the attachment where
                            ' it is.
                            Dim NewMediaId = _MyriadDatabase.Media.ReadFirstAvailableId(_DatabaseSettings.ArchiveAudioRangeStart, True)
                            ' Attachments with no free archive ID keep their current ID, and the
                            ' story is still archived.
                            If IsInRange(NewMediaId, _DatabaseSettings.ArchiveAudioRangeStart, _DatabaseSettings.ArchiveAudioRangeEnd) Then
                                Dim Result = Await _MyriadDatabase.Media.MoveItemAsync(Attachment.MediaId, NewMediaId, Nothing, True)
                                ' A move that fails is neither renumbered on the story nor added
                                ' to the rollback list.
                                If Result Then
                                    ' The old ID is copied to a local before Attachment.MediaId
                                    ' changes, so the lambda captures the original ID instead of
                                    ' reading the updated property later.
                                    Dim OldMediaId = Attachment.MediaId
                                    RollbackMoves.Add(Function() _MyriadDatabase.Media.MoveItemAsync(NewMediaId, OldMediaId, Nothing, True))
                                    Attachment.MediaId = NewMediaId
                                End If
                            Else
                                'not in archive range so don't copy archived story media
                            End If

                        Next
                    End If

                    'write story to database (update)
                    Dim ReferenceResult As IntegerResult
                    Try
                        ' An exception here becomes a zero-reference result, so the rollback below
                        ' still runs instead of the outer Catch.
                        ReferenceResult = Await WriteStoryAsync(StoryResult.Result, False)
                    Catch ex As Exception
                        ReferenceResult = New IntegerResult(0, ex)
                    End Try

                    'write story archive to edit history
                    If ReferenceResult.Result = 0 Then
                        ' A zero reference means the write did not save. The history entry is then
                        ' skipped, and media moved above is moved back to its original IDs.
                        For Each Rollback In RollbackMoves
                            ' Rollbacks run one at a time in the order the moves were made, and
                            ' their results are not checked.
                            Await Rollback()
                        Next
                        ___BRDebug.ExitMethod("Failed to move story's audio")
                        Return New BooleanResult(ReferenceResult)
                    End If
                    ' The entry uses the original story reference and the current UTC time, and is
                    ' reached only after the write returned a non-zero reference.
                    Await AddToEditHistoryAsync(NewsItemTypeEnum.Story, reference, DateTime.UtcNow, "Story Archived")

                End Using

                Return New BooleanResult(True)

            Catch ex As Exception
                ' This also catches exceptions from the media moves and from the history write,
                ' which can happen after the story has already been saved.
                Return New BooleanResult(ex)
            Finally
                DebugMode.ExitMethod2()
            End Try
        End Function
#End Region

#Region "Story Media"
#End Region

#Region "EditHistory"

        ''' <summary>
        ''' A Nothing params object returns a failed result without opening a connection.
        ''' </summary>
        Public Async Function SearchNewsStoriesEditHistoryAsync(params As SearchNewsEditHistoryParams) As Task(Of ObjectResult(Of List(Of EditHistoryItem))) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.SearchNewsStoriesEditHistoryAsync
            If params Is Nothing Then Return New ObjectResult(Of List(Of EditHistoryItem))(Nothing, "No parameters specified.")

            Try

                Dim Result As New List(Of EditHistoryItem)
                Using Connection = Await GetNewDbConnectionAsync()
                    Using SearchCommand As New SqlCommand

                        'configure command
                        SearchCommand.Connection = Connection
                        SearchCommand.CommandText = "SELECT "
                        ' A MaxResults of zero or less adds no TOP clause, so every matching row
                        ' is returned.
                        If params.MaxResults > 0 Then
                            ' The invariant-culture string keeps the number's formatting
                            ' independent of the current culture inside the SQL text.
                            SearchCommand.CommandText &= $" TOP {ToInvariantString(params.MaxResults)}"
                        End If
                        ' The LEFT JOIN keeps history rows whose reference matches no story; their
                        ' Title comes back null.
                        SearchCommand.CommandText &= " [EditHistory].*, [Stories].[Title] AS TITLE FROM [EditHistory] " &
                            "LEFT JOIN [Stories] ON [EditHistory].ItemReference = [Stories].[Reference] "

                        'build where statement
                        Dim Wheres As New Lazy(Of List(Of String))
                        ' The Lazy list is created only when the first filter is added, so
                        ' IsValueCreated later shows whether any WHERE clause is needed.
                        If params.ItemType IsNot Nothing Then
                            Wheres.Value.Add("([EditHistory].[ItemType] = @ItemType)")
                            SearchCommand.Parameters.AddWithValue("@ItemType", params.ItemType.Value)
                        End If
                        If Not String.IsNullOrWhiteSpace(params.LoginName) Then
                            Wheres.Value.Add("([LoginName] = @LoginName)")
                            SearchCommand.Parameters.AddWithValue("@LoginName", params.LoginName)
                        End If
                        If Not String.IsNullOrWhiteSpace(params.LocationName) Then
                            Wheres.Value.Add("([ComputerName] = @ComputerName)")
                            SearchCommand.Parameters.AddWithValue("@ComputerName", params.LocationName)
                        End If
                        If Not String.IsNullOrWhiteSpace(params.Notes) Then
                            Wheres.Value.Add("([Notes] LIKE @Notes)")
                            ' Notes are matched as a substring by wrapping them in % wildcards;
                            ' e.g. "Archived" matches "Story Archived".
                            SearchCommand.Parameters.AddWithValue("@Notes", $"%{params.Notes}%")
                        End If
                        ' When both dates are set, BETWEEN bounds the range inclusively at both
                        ' ends; when only one is set, the range is open on the other side.
                        If params.StartDateUtc IsNot Nothing AndAlso params.EndDateUtc IsNot Nothing Then
                            Wheres.Value.Add("([ActionDateUtc] BETWEEN @StartDate AND @EndDate)")
                            SearchCommand.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value)
                            SearchCommand.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value)
                        ElseIf params.StartDateUtc IsNot Nothing Then
                            Wheres.Value.Add("([ActionDateUtc] >= @StartDate)")
                            SearchCommand.Parameters.AddWithValue("@StartDate", params.StartDateUtc.Value)
                        ElseIf params.EndDateUtc IsNot Nothing Then
                            Wheres.Value.Add("([ActionDateUtc] <= @EndDate)")
                            SearchCommand.Parameters.AddWithValue("@EndDate", params.EndDateUtc.Value)
                        End If

                        'add where statement
                        If Wheres.IsValueCreated Then
                            ' Filters are joined with AND, so a row must match every filter that
                            ' was set.
                            SearchCommand.CommandText &= " WHERE " & Join(Wheres.Value.ToArray, " AND ")
                        End If

                        'order items
                        SearchCommand.CommandText &= " ORDER BY [ActionDateUtc]"

                        Using Reader = Await DatabaseMethods.ExecuteReaderRetryAsync(SearchCommand, 5, 250)
                            While Await Reader.ReadAsync
                                Dim Item As New EditHistoryItem

                                'read item properties
                                Item.TimestampUtc = CDate(DatabaseMethods.SafeItem(Reader, "ActionDateUtc", Nothing))
                                ' The stored timestamps are in UTC and are converted to local time
                                ' for the returned item.
                                If Item.TimestampUtc IsNot Nothing Then
                                    Item.TimestampUtc = Item.TimestampUtc.Value.ToLocalTime
                                End If
                                Item.LocationName = DatabaseMethods.SafeItem(Reader, "ComputerName", Nothing)
                                Item.LoginName = DatabaseMethods.SafeItem(Reader, "LoginName", Nothing)
                                ' ItemType is stored as an integer and cast back to the enum.
                                Item.ItemType = CType(CInt(DatabaseMethods.SafeItem(Reader, "ItemType", Nothing)), NewsItemTypeEnum)
                                ' Title comes from the column alias on the joined Stories table.
                                Item.ItemTitle = DatabaseMethods.SafeItem(Reader, "Title", Nothing)
                                Item.Notes = DatabaseMethods.SafeItem(Reader, "Notes", Nothing)

                                'add results
                                Result.Add(Item)

                            End While
                        End Using
                    End Using
                End Using

                'return results
                Return New ObjectResult(Of List(Of EditHistoryItem))(Result)

            Catch ex As Exception
                ' The exception is logged, and its message is returned with it in a result that
                ' holds no list.
                ___BRDebug.AppendException2(ex)
                Return New ObjectResult(Of List(Of EditHistoryItem))(Nothing, ex.Message, ex)
            End Try
        End Function
#End Region

    End Class

End Namespace
