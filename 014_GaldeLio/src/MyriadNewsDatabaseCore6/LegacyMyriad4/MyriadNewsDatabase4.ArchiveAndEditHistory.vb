' Archives a news story by reading it, moving any audio that may be changed automatically into the
' archive audio id range, and saving it under the archive category. If the save fails, those moves
' are reversed. Both public entry points open their own connection and run the edit history insert
' through a private overload that takes an open connection. A separate method counts the stored
' stories.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.Enums
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Radio.Common
Imports System.Data.SqlClient

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
    Partial Public Class MyriadNewsDatabase4
        Implements INewsDatabase, INewsSr6

#Region "Story Access"

#Region "Archive Stories"
        ''' <summary>
        ''' Archives the specified story
        ''' </summary>
        ''' <param name="reference">The reference of the story to archive</param>
        Public Async Function ArchiveStoryAsync(reference As Integer) As Task(Of BooleanResult) Implements INewsDatabase.ArchiveStoryAsync
            ___BRDebug.EnterMethod2(DebugMode.Database, String.Format("Reference: {0}", reference))

            'Validate
            If reference <= 0 Then
                ' A reference of zero or below is rejected here, before any database access and
                ' outside the Try block.
                ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid Story reference")
                Return New BooleanResult(False, "Invalid Story reference")
            End If

            Try
                'Get the Story from the database
                Dim readStoryRes = Await ReadStoryAsync(reference)
                ' The null-conditional check sends both a missing result object and a missing
                ' story down this failure path, and the returned result is built from the read
                ' result.
                If readStoryRes?.Result Is Nothing Then
                    ___BRDebug.ExitMethod2(DebugMode.Database, "Failed to read story from database")
                    Return New BooleanResult(readStoryRes)
                End If

                'Check if needs to be archived and archive if need to
                If readStoryRes.Result.Category = CInt(StoryCategoryEnum.Archive) Then
                    ' A story that is already archived returns success without saving, moving
                    ' audio or writing edit history.
                    ___BRDebug.ExitMethod2(DebugMode.Database, "Already in Archive Category")
                    Return New BooleanResult(True) 'It's saved
                End If

                ' The category change is held only in memory until WriteStoryAsync saves it below.
                readStoryRes.Result.Category = StoryCategoryEnum.Archive
                ' WriteStoryAsync does not receive this connection, so here it serves only the
                ' edit history insert after a successful save.
                Using conn = Await GetNewDbConnectionAsync()
                    ' Each successful audio move adds a matching reverse move, so the original ids
                    ' can be put back if the save fails.
                    Dim undoMoves As New List(Of Func(Of Task))
                    If readStoryRes?.Result?.MediaAttachments IsNot Nothing AndAlso readStoryRes.Result.MediaAttachments.Count > 0 Then
                        For Each mediaAttachment In readStoryRes.Result.MediaAttachments
                            ' When CanAutoAlterAudio returns Nothing, the condition evaluates as
                            ' false and the attachment is left where it is.
                            If CanAutoAlterAudio(mediaAttachment.MediaId)?.Result Then
                                ' The first free id at or after the archive range start can lie
                                ' past the range end, so it is checked before use.
                                Dim newAudioId = _MyriadDatabase.Media.ReadFirstAvailableId(_DatabaseSettings.ArchiveAudioRangeStart, True)
                                ' The old id is captured before MediaId is overwritten, so the
                                ' undo lambda moves the audio back to its original id.
                                Dim oldAudioId = mediaAttachment.MediaId
                                ' With a range of 1000 to 1999 and 2000 as the first free id, the
                                ' check fails and the attachment keeps its id, but the story is
                                ' still archived.
                                If IsInRange(newAudioId, _DatabaseSettings.ArchiveAudioRangeStart, _DatabaseSettings.ArchiveAudioRangeEnd) Then
                                    Dim moved = Await _MyriadDatabase.Media.MoveItemAsync(mediaAttachment.MediaId, newAudioId, Nothing, True)
                                    If moved Then
                                        mediaAttachment.MediaId = newAudioId
                                        undoMoves.Add(Function() _MyriadDatabase.Media.MoveItemAsync(newAudioId, oldAudioId, Nothing, True))
                                    End If
                                End If
                            End If
                        Next
                    End If
                    'Save the Story
                    Dim saveStoryRes As IntegerResult
                    ' An exception from the write becomes a zero result, so it takes the same undo
                    ' path as an ordinary failed save.
                    Try
                        saveStoryRes = Await WriteStoryAsync(readStoryRes.Result, False)
                    Catch ex As Exception
                        saveStoryRes = New IntegerResult(0, ex)
                    End Try
                    ' A zero result counts as a failed save, and the recorded moves are then
                    ' awaited one at a time in the order they were made.
                    If saveStoryRes.Result = 0 Then
                        For Each undoMove In undoMoves
                            Await undoMove()
                        Next
                        Dim msg As String = "Failed to move story's audio"
                        ___BRDebug.ExitMethod(msg)
                        Return New BooleanResult(saveStoryRes)
                    End If

                    'Update edit history
                    Await AddToEditHistoryAsync(conn, NewsItemTypeEnum.StoryArchive, reference, DateTime.UtcNow, "Story Archived")
                End Using
                ' The edit history call's BooleanResult is not inspected, so this success does not
                ' depend on whether the insert succeeded.
                Return New BooleanResult(True)
            Catch ex As Exception
                ' An exception from the read, an audio move or opening the connection becomes a
                ' failed result.
                Return New BooleanResult(ex)
            Finally
                ___BRDebug.ExitMethod2(DebugMode.Database, "")
            End Try
        End Function
#End Region

#End Region

        ''' <summary>
        ''' Adds a new edit history record to the database
        ''' </summary>
        ''' <param name="itemType">The type of item (either story or rundown)</param>
        ''' <param name="reference">The reference of the item</param>
        ''' <param name="historyDateUtc">The Utc date and time of the history action</param>
        ''' <param name="notes">Any notes for the history action (optional)</param>
        ''' <returns>Boolean result.</returns>
        Public Async Function AddToEditHistoryAsync(itemType As NewsItemTypeEnum, reference As Integer, historyDateUtc As Date, notes As String) As Task(Of BooleanResult) Implements INewsDatabase.AddToEditHistoryAsync
            ' The connection is opened here and disposed once the private overload has finished
            ' the insert.
            Try
                Using conn = Await GetNewDbConnectionAsync()
                    Return Await AddToEditHistoryAsync(conn, itemType, reference, historyDateUtc, notes)
                End Using
            Catch ex As Exception
                ' The private overload catches its own exceptions, so mainly failures to open the
                ' connection arrive here.
                Return New BooleanResult(False, ex)
            End Try
        End Function

        ''' <summary>
        ''' Adds a new edit history record to the database
        ''' </summary>
        ''' <param name="conn">The current open connection to the database</param>
        ''' <param name="itemType">The type of item (either story, rundown or library)</param>
        ''' <param name="reference">The reference of the item</param>
        ''' <param name="historyDateUtc">The Utc date and time of the history action</param>
        ''' <param name="notes">Any notes for the history action (optional)</param>
        ''' <returns>Boolean result.</returns>
        Private Async Function AddToEditHistoryAsync(conn As SqlConnection, itemType As NewsItemTypeEnum, reference As Integer, historyDateUtc As Date, notes As String) As Task(Of BooleanResult)
            Try
                ' Each call inserts exactly one EditHistory row, using a parameterised command.
                Using cmd As New SqlCommand("INSERT INTO [EditHistory] ([ItemType],[ItemReference],[ActionDate],[LoginName],[ComputerName],[Notes]) VALUES (@ItemType,@ItemReference,@ActionDate,@LoginName,@ComputerName,@Notes)", conn)

                    With cmd.Parameters
                        .AddWithValue("@ItemType", itemType)
                        .AddWithValue("@ItemReference", reference)
                        .AddWithValue("@ActionDate", historyDateUtc)
                        ' If CurrentUser is not a Directory6.Contact, the cast throws, and the
                        ' Catch below returns that exception as a failure.
                        .AddWithValue("@LoginName", CType(CurrentUser, Directory6.Contact).LoginName)
                        ' The machine name is stored in upper case, so the same computer is always
                        ' recorded the same way.
                        .AddWithValue("@ComputerName", My.Computer.Name.ToUpper)
                        .AddWithValue("@Notes", notes)
                    End With

                    Await cmd.ExecuteNonQueryRetryAsync(5, 250)
                End Using
                Return New BooleanResult(True)
            Catch ex As Exception
                Return New BooleanResult(False, ex)
            End Try
        End Function


        ''' <summary>
        ''' Returns the number of stories through an IntegerResult, or a failed result carrying the
        ''' reported error message.
        ''' </summary>
        Public Async Function ReadTotalNumberStoriesAsync() As Task(Of IntegerResult) Implements INewsDatabase.ReadTotalNumberStoriesAsync
            ___BRDebug.EnterMethod2(DebugMode.Database, "")
            Try
                Using conn = Await GetNewDbConnectionAsync()
                    ' COUNT over the column counts only rows whose Reference is not NULL.
                    Using cmd As New SqlCommand("SELECT count([Reference]) FROM [Stories]", conn)

                        ' COUNT always returns a single row, so the scalar can be converted
                        ' without a DBNull check.
                        Dim outpt As Integer = CInt(Await cmd.ExecuteScalarAsync)
                        Return New IntegerResult(outpt)

                    End Using
                End Using

            Catch ex As Exception
                ' ReportError returns the message text, which is passed into the failed result
                ' together with the exception.
                Dim msg As String = ___BRDebug.ReportError("reading the total number of stories from the database", ex, True)
                Return New IntegerResult(msg, ex)
            Finally
                ' The debug exit runs on both the success and the failure path.
                ___BRDebug.ExitMethod2(DebugMode.Database, "")
            End Try
        End Function

    End Class

End Namespace
