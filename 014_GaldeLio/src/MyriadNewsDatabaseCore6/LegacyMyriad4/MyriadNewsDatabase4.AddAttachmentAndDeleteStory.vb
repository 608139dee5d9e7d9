' Saves an image attachment for a news story to disk and records it in the database, and deletes a
' story along with its related rows, audio media and attachment files. Attachment files go into a
' StoryFiles folder under the news file location, and each name starts with the story reference
' and a hyphen. The delete method finds the files to remove by that same prefix. Adding writes the
' file first and removes it again if any later step throws. Deleting runs its database work inside
' a transaction scope and removes files only after that scope has been completed, logging each
' file failure instead of returning it. The code is compiled only when NETFRAMEWORK is defined.
#If NETFRAMEWORK Then
Imports System.Data.SqlClient, System.IO, System.Text, GaldeLio.Common6, GaldeLio.MyriadCore6, GaldeLio.MyriadDatabaseCore6, GaldeLio.MyriadDatabaseCore6.News.DBObjects, GaldeLio.MyriadDatabaseCore6.News.Enums, GaldeLio.MyriadMediaEngineCore6
Imports System.Collections.Concurrent, System.Collections.ObjectModel, System.ComponentModel, System.Transactions, System.Web

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsSr6

#Region "Story Attachments"

    ''' <summary>
    ''' On success the result holds the stored filename, which has no folder and no reference
    ''' prefix. Failures return a result built from a message or an exception.
    ''' </summary>
    Async Function AddStoryImageAttachmentAsync(
                                                                   storyReference As Integer,
                                                                   filename As String,
                                                                   data As Byte()) _
                                                                  As Task(Of StringResult) Implements News.Database.INewsDatabase.AddStoryImageAttachmentAsync

        If storyReference <= 0 Then Return New StringResult(False, "Invalid Story reference")

        If String.IsNullOrWhiteSpace(filename) Then Return New StringResult(False, New ArgumentNullException(NameOf(filename)))

        ' Null or empty data is rejected before the folder is created or anything is written.
        If data Is Nothing OrElse data.Length = 0 Then Return New StringResult("", New ArgumentException(NameOf(data)))

        ' Stays Nothing until the write has succeeded, so the catch block only ever deletes a file
        ' that this call created.
        Dim writtenPath As String = Nothing

        Try
            ' Write the file
            Dim storyFilesPath As String = Path.Combine(_FileLocations.News, "StoryFiles")

            If Not Directory.Exists(storyFilesPath) Then Directory.CreateDirectory(storyFilesPath)

            Dim reference As String = ToInvariantString(storyReference)
            Dim filenameOnly As String = Path.GetFileNameWithoutExtension(filename)
            Dim fileSequenceNumber As Integer = 0
            Dim increment As String = ""
            Dim extension As String = Path.GetExtension(filename)

            ' For example, reference 42 and filename "photo.jpg" give "42-photo.jpg".
            Dim fullPath As String = Path.Combine(storyFilesPath, $"{reference}-{filenameOnly}{extension}")

            ' Picks the first name not already on disk. If "42-photo.jpg" and "42-photo[1].jpg"
            ' both exist, the loop stops at "42-photo[2].jpg".
            While File.Exists(fullPath)
                fileSequenceNumber += 1
                increment = ToInvariantString(fileSequenceNumber)
                fullPath = Path.Combine(storyFilesPath, $"{reference}-{filenameOnly}[{increment}]{extension}")
            End While

            ' Write the file.
            File.WriteAllBytes(fullPath, data)
            writtenPath = fullPath

            ' The database and the caller get the name without the reference prefix, such as
            ' "photo[2].jpg". The file on disk is therefore the reference, a hyphen, and this
            ' value.
            If fileSequenceNumber = 0 Then
                filename = $"{filenameOnly}{extension}"
            Else
                filename = $"{filenameOnly}[{increment}]{extension}"
            End If

            Using newConnection = Await GetNewDbConnectionAsync()

                ' Add the file reference to the database.
                Using newCommand As New SqlCommand(
                    "INSERT INTO [StoryAttachments] ([StoryReference], [Position], [ImageFilename]) VALUES " +
                    "(@StoryRef, (SELECT ISNULL(MAX([Position])+1,1) FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef), @ImageFilename)", newConnection)
                    ' The subquery in the statement sets Position to one more than the story's
                    ' highest existing position, or 1 when the story has no attachments yet.
                    newCommand.Parameters.AddWithValue("@StoryRef", storyReference)
                    newCommand.Parameters.AddWithValue("@ImageFilename", filename)
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(newCommand, 5, 250)
                End Using

                ' The history entry uses the same connection and records the final stored name,
                ' including any bracketed number.
                Await AddToEditHistoryAsync(newConnection, NewsItemTypeEnum.Story, storyReference, DateTime.UtcNow, $"Added attachment {filename}")

            End Using

            Return New StringResult(filename)

        Catch ex As Exception
            ' A failure during cleanup is only logged, so the result still carries the exception
            ' that caused the failure.
            If writtenPath IsNot Nothing Then
                Try
                    File.Delete(writtenPath)
                Catch deleteEx As Exception
                    ___BRDebug.AppendException2(deleteEx)
                End Try
            End If
            Return New StringResult(False, ex)
        End Try

    End Function

#End Region

#Region "Story"

    ''' <summary>
    ''' Returns a failed result for a reference of zero or less without touching the database.
    ''' </summary>
    Async Function DeleteStoryAsync(reference As Integer) As Task(Of BooleanResult) Implements News.Database.INewsDatabase.DeleteStoryAsync
        ___BRDebug.EnterMethod2(DebugMode.News, $"Reference: {reference}")

        If reference <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.News, "Invalid Story reference")
            Return New BooleanResult(False, "Invalid Story reference")
        End If

        Try
            ' The database steps below are kept only if Complete is reached. Leaving the scope
            ' early through an exception undoes them.
            Using newTransaction As TransactionScope = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)

                Using newConnection = Await GetNewDbConnectionAsync()

                    ' Delete any audio.
                    If DatabaseSettings.DeleteStoryAudio Then
                        ' Media references are read before any rows are deleted, because the
                        ' StoriesAudio rows that link them are removed later in this same scope.
                        Dim audioFiles As New List(Of Integer)
                        Using newCmd_audio As New SqlCommand(
                            "SELECT DISTINCT [HDReference] FROM [StoriesAudio] WHERE [StoryReference] = @StoryID", newConnection)

                            newCmd_audio.Parameters.AddWithValue("@StoryID", reference)
                            Using newReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(newCmd_audio, 5, 250)
                                While Await newReader.ReadAsync()
                                    audioFiles.Add(CInt(newReader("HDReference")))
                                End While
                            End Using
                        End Using

                        If audioFiles.Any Then
                            For Each fileReference In audioFiles
                                ' Each referenced media item is deleted one at a time. This whole
                                ' step is skipped when the DeleteStoryAudio setting is off.
                                Await MyriadDatabase.Media.DeleteItemAsync(fileReference, Nothing, True)
                            Next
                        End If

                    End If

                    ' Add the delete statements, and execute them.
                    Dim sqlStatements As New List(Of String) From {
                        "DELETE FROM [Stories] WHERE [Reference] = @StoryID",
                        "DELETE FROM [StoryAttachments] WHERE [StoryReference] = @StoryID",
                        "DELETE FROM [StoriesAudio] WHERE [StoryReference] = @StoryID",
                        "DELETE FROM [StoryDestinations] WHERE [StoryReference] = @StoryID",
                        $"DELETE FROM [BulletinItems] WHERE [ItemType] = {Val(NewsItemTypeEnum.Story)} AND [ItemReference] = @StoryID"
                    }

                    ' The five statements are joined with spaces into a single batch that shares
                    ' one @StoryID parameter. The BulletinItems delete also filters on the story
                    ' item type, so other item types with the same reference are kept.
                    Using sqlCmd As New SqlCommand(Join(sqlStatements.ToArray, " ") + ";", newConnection)
                        sqlCmd.Parameters.AddWithValue("@StoryID", reference)
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlCmd, 5, 250)
                    End Using

                    Await AddToEditHistoryAsync(newConnection, NewsItemTypeEnum.Story, reference, Date.UtcNow, "Story Deleted")

                End Using

                ' Reached only after every delete and the history entry have succeeded.
                newTransaction.Complete()

            End Using

                ' Delete any attachments.
                Dim filePath As String = Path.Combine(_FileLocations.News, "StoryFiles")
                ' For reference 42 this gives "42-*.*". The hyphen stops it from matching files
                ' for story 420, whose names start with "420-".
                Dim fileFilter As String = $"{ToInvariantString(reference)}-*.*"

                ' A missing folder gives an empty list instead of an exception.
                Dim filesList As IEnumerable(Of String) = If(Directory.Exists(filePath), Directory.EnumerateFiles(filePath, fileFilter), Enumerable.Empty(Of String)())

                ' The DFS compatibility setting decides which delete call is used. Either way, a
                ' failure on one file is logged and the loop moves on to the next.
                If DbCoreShared.UseDFSCompatibility Then
                    For Each foundFile In filesList
                        Try
                            GeneralEx.DFSDelete(foundFile)
                        Catch ex As Exception
                            ___BRDebug.AppendException2(ex)
                        End Try
                    Next
                Else
                    For Each foundFile In filesList
                        Try
                            File.Delete(foundFile)
                        Catch ex As Exception
                            ___BRDebug.AppendException2(ex)
                        End Try
                    Next
                End If

            ' True even when some files could not be deleted, because those failures were only
            ' logged.
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        Finally
            ' Logs the exit on every path through the Try block. The early invalid-reference
            ' return logs its own exit instead.
            ___BRDebug.ExitMethod2(DebugMode.News, "")
        End Try
    End Function

#End Region

End Class
End Namespace
#End If
