' Deletes a single story and counts all stories in the news database. Deletion runs in three
' stages. First, when the settings ask for it, media linked through StoryMedia is looked up and
' handed to the media database for removal. Next, the story row, its attachment, media,
' destination and bulletin-item rows are deleted and an edit-history entry is written, all inside
' one ReadCommitted transaction scope. Last, files in the StoryFiles folder whose names begin with
' the reference are removed. Both methods open their own connection and report failures through
' result objects rather than by throwing.
Imports System.ServiceModel
Imports System.Transactions
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Enums
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports Newtonsoft.Json

Namespace MyriadNewsDatabaseCore6.Database

    Partial Public Class NewsDatabase

#Region "Methods"

        Public Async Function DeleteStoryAsync(reference As Integer) As Task(Of BooleanResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.DeleteStoryAsync

            Dbg.EnterMethod($"Reference: {reference}")

            ' Zero and negative references are rejected before any database or file access.
            If reference <= 0 Then
                Dbg.ExitMethod("Invalid Story reference")
                Return New BooleanResult(False, "Invalid Story reference")
            End If

            Try

                ' Media removal happens before the transaction scope opens, so media already
                ' deleted here stays deleted even if the story delete later fails.
                If DatabaseSettings.DeleteStoryAudio = True Then

                    'Get List of MediaId's
                    Dim mediaIDs As List(Of Integer)
                    Using _conn As SqlConnection = Await GetNewDbConnectionAsync()
                        mediaIDs = New List(Of Integer)

                        Using _cmd = New SqlCommand("SELECT DISTINCT [MediaId] FROM [StoryMedia] WHERE [StoryReference] = @StoryID", _conn)

                            _cmd.Parameters.AddWithValue("@StoryID", reference)

                            Using sdr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(_cmd, 5, 250)
                                While Await sdr.ReadAsync
                                    mediaIDs.Add(Val(sdr("MediaId")))
                                End While
                            End Using

                        End Using

                        'Delete Media Audio
                        If mediaIDs.Any Then
                            For Each mediaID As Integer In mediaIDs
                                ' Media is passed to the media database for deletion only when
                                ' AudioIsInCaptureRange reports success for it.
                                If Common6.CommonMethods.IsSuccess(AudioIsInCaptureRange(mediaID)) Then
                                    Await MyriadDatabase.Media.DeleteItemAsync(mediaID, Nothing, True)
                                End If
                            Next
                        End If

                    End Using

                End If

                Using _transaction = DatabaseMethods.CreateTransactionScope(IsolationLevel.ReadCommitted)

                    Using _conn As SqlConnection = Await GetNewDbConnectionAsync()

                        Dim SQLList As New List(Of String)
                        SQLList.Add("DELETE FROM [Stories] WHERE [Reference] = @StoryID")
                        SQLList.Add("DELETE FROM [StoryAttachments] WHERE [StoryReference] = @StoryID")
                        SQLList.Add("DELETE FROM [StoryMedia] WHERE [StoryReference] = @StoryID")
                        SQLList.Add("DELETE FROM [StoryDestinations] WHERE [StoryReference] = @StoryID")
                        ' The item type's numeric value is written straight into the SQL text,
                        ' while the story reference stays a parameter.
                        SQLList.Add($"DELETE FROM [BulletinItems] WHERE [ItemType] = {Val(NewsItemTypeEnum.Story)} AND [ItemReference] = @StoryID")

                        ' The five statements are joined with spaces into one batch ending in a
                        ' semicolon, so a single @StoryID parameter serves all of them.
                        Using _cmd = New SqlCommand(Join(SQLList.ToArray, " ") & ";", _conn)

                            _cmd.Parameters.AddWithValue("@StoryID", ToInvariantString(reference))

                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(_cmd, 5, 250)

                        End Using

                        ' The history entry uses the same connection inside the scope, so it
                        ' commits or rolls back together with the deletes.
                        Await AddToEditHistoryAsync(_conn, NewsItemTypeEnum.Story, reference, Date.UtcNow, "Story Deleted")

                    End Using

                    ' Complete only marks the scope as finished. The commit happens when the scope
                    ' is disposed, which means it still commits even if the file cleanup below
                    ' throws.
                    _transaction.Complete()

                    Dim _foldername As String = IO.Path.Combine(FileLocations.News, "StoryFiles")
                    ' For example, reference 42 gives "42-*", which matches "42-a.txt" but not
                    ' "420-a.txt".
                    Dim _filespec As String = $"{ToInvariantString(reference)}-*"

                    ' A missing folder raises an exception that the outer Catch turns into a
                    ' failed result. Because enumeration is lazy, errors can surface inside the
                    ' loops.
                    Dim filenames = IO.Directory.EnumerateFiles(_foldername, _filespec)

                    If DbCoreShared.UseDFSCompatibility Then
                        'Run Slow but Smooth with DFS Test (FOR DFS SHARES FROM OTHER PCs ONLY)
                        For Each filename In filenames
                            ' Errors are swallowed for each file, so one file that cannot be
                            ' deleted does not stop the remaining deletions.
                            Try
                                DFSDelete(filename)
                            Catch ex As Exception
                                'We can ignore 'File not Found' exceptions.
                            End Try
                        Next
                    Else
                        'Run Fast Smashing with Non DFS Test
                        For Each filename In filenames.AsParallel
                            Try
                                IO.File.Delete(filename)
                            Catch ex As Exception
                                'We can ignore 'File not Found' exceptions.
                            End Try
                        Next
                    End If

                    Return New BooleanResult(True)

                End Using

            Catch ex As Exception
                Dbg.AppendException(ex)
                ' FailMessage is replaced by the text returned from ReportError.
                Return New BooleanResult(False, ex) With {.FailMessage = Dbg.ReportError($"deleting story {reference}", ex)}
            Finally
                Dbg.ExitMethod()
            End Try

        End Function

        Public Async Function ReadTotalNumberStoriesAsync() As Task(Of IntegerResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.ReadTotalNumberStoriesAsync

            Dbg.EnterMethod()

            Try

                Using _conn As SqlConnection = Await GetNewDbConnectionAsync()

                    Using _cmd = New SqlCommand("SELECT count([Reference]) FROM [Stories]", _conn)

                        ' The scalar result is an Object, and it is converted implicitly to
                        ' Integer here.
                        Dim _count As Integer = Await _cmd.ExecuteScalarAsync()

                        Return New IntegerResult(_count)

                    End Using
                End Using

            Catch ex As Exception
                Dim _message = Dbg.ReportError("reading the total number of stories from the database", ex)
                Return New IntegerResult(_message, ex)
            Finally
                Dbg.ExitMethod()
            End Try

        End Function

#End Region

    End Class

End Namespace
