' Stores, reads and deletes story image attachments as files in a StoryFiles folder under the news
' file location, and records them in the StoryAttachments table. Adding writes the file first,
' under a name made unique with a bracketed counter, then inserts a row at the story's next
' position and logs edit history. Reading and deleting rebuild the path through GetStoryFilePath,
' which keeps it inside that folder. Another method reports whether any story uses a category, and
' most methods return result objects that carry the exception instead of throwing.
Imports System.IO

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Database.Data
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Filters
Imports GaldeLio.MyriadDatabaseCore6.News.Parameters

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements INewsDatabase


    Public Async Function ReadStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of ObjectResult(Of Byte())) Implements INewsDatabase.ReadStoryImageAttachmentAsync
        ' The file read below is synchronous; awaiting a completed task only gives this Async
        ' method an await.
        Await Task.CompletedTask
        Try

            ' Files on disk carry the story reference as a prefix, so story 42 with "pic.png"
            ' reads "42-pic.png". A name that resolves outside the folder throws here and is
            ' returned through the catch.
            Dim path As String = GetStoryFilePath(IO.Path.Combine(FileLocations.News, "StoryFiles"), storyReference, filename)
            Return New ObjectResult(Of Byte())(File.ReadAllBytes(path))
        Catch ex As Exception
            Return New ObjectResult(Of Byte())(Nothing, ex.Message, ex)
        End Try
    End Function

    Public Async Function AddStoryImageAttachmentAsync(storyReference As Integer, filename As String, data() As Byte) As Task(Of StringResult) Implements INewsDatabase.AddStoryImageAttachmentAsync
        If storyReference <= 0 Then Return New StringResult(CStr(False), "Invalid Story reference")

        If String.IsNullOrWhiteSpace(filename) Then Return New StringResult(CStr(False), New ArgumentNullException(NameOf(filename)))

        If data Is Nothing OrElse data.Length = 0 Then Return New StringResult("", New ArgumentException(NameOf(data)))
        Dim storyFolder As String = Path.Combine(_FileLocations.News, "StoryFiles")
        Dim attachmentCount As Integer

        Try

            If Not Directory.Exists(storyFolder) Then Directory.CreateDirectory(storyFolder)

            Dim storyRefString As String = storyReference.ToInvariantString
            Dim origFilename As String = Path.GetFileNameWithoutExtension(filename)
            Dim reference As String = ""
            Dim extension As String = Path.GetExtension(filename)
            Dim persistFilename As String = Path.Combine(storyFolder, $"{storyRefString}-{origFilename}{extension}")
            ' If "42-pic.png" exists, the loop tries "42-pic[1].png", then "42-pic[2].png", and so
            ' on until a free name is found.
            Do While File.Exists(persistFilename)
                attachmentCount += 1
                reference = attachmentCount.ToInvariantString
                persistFilename = Path.Combine(storyFolder, $"{storyRefString}-{origFilename}[{reference}]{extension}")
            Loop
            File.WriteAllBytes(persistFilename, data)
            ' The stored and returned name leaves out the story prefix, so callers can pass it
            ' straight back to the read and delete methods, which add the prefix again.
            If attachmentCount = 0 Then
                filename = $"{origFilename}{extension}"
            Else
                filename = $"{origFilename}[{reference}]{extension}"
            End If

            Using connection As SqlClient.SqlConnection = Await GetNewDbConnectionAsync()
                ' Position is computed inside the insert as the story's highest position plus one.
                ' When the story has no rows, MAX is NULL and ISNULL gives 1.
                Dim sql As String = "INSERT INTO [StoryAttachments] ([StoryReference], [Position], [ImageFilename]) VALUES (@StoryRef, (SELECT ISNULL(MAX([Position])+1,1) FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef), @ImageFilename)"
                Using cmd As New SqlClient.SqlCommand(sql, connection)
                    cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                    cmd.Parameters.AddWithValue("@ImageFilename", filename)
                    Await cmd.ExecuteNonQueryRetryAsync(5, 250)
                End Using

                ' This runs on the same open connection after the insert. If it throws, the
                ' written file and the inserted row stay in place while the result reports
                ' failure.
                Await AddToEditHistoryAsync(connection, NewsItemTypeEnum.StoryImageAttachmentAdded, storyReference, DateTime.UtcNow, $"Added attachment {filename}")
            End Using

            Return New StringResult(filename)
        Catch ex As Exception
            Return New StringResult(CStr(False), ex)
        End Try

    End Function

    Public Async Function DeleteNewsStoryMediaAttachmentAsync(mediaId As Integer) As Task(Of BooleanResult) Implements INewsDatabase.DeleteNewsStoryMediaAttachmentAsync
        ' Media attachments are handled by the shared MyriadMedia code using this database's
        ' connection string.
        Return Await MyriadDatabaseCore6.MyriadMedia.DeleteNewsStoryMediaAttachmentFromDatabaseAsync(_DatabaseConnectionString, mediaId)
    End Function

    Public Async Function DeleteStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of BooleanResult) Implements INewsDatabase.DeleteStoryImageAttachmentAsync
        If storyReference <= 0 Then Return New BooleanResult(False, New ArgumentException(NameOf(storyReference)))
        If String.IsNullOrWhiteSpace(filename) Then Return New BooleanResult(False, New ArgumentException(NameOf(filename)))

        Try
            Dim path As String = GetStoryFilePath(IO.Path.Combine(_FileLocations.News, "StoryFiles"), storyReference, filename)
            ' The path is resolved before any database work, so an escaping filename fails without
            ' deleting a row. The row is deleted before the file.
            Using connection As SqlClient.SqlConnection = Await GetNewDbConnectionAsync(), cmd As New SqlClient.SqlCommand("DELETE FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef AND [ImageFilename] = @Filename", connection)
                cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                cmd.Parameters.AddWithValue("@Filename", filename)
                Await cmd.ExecuteNonQueryRetryAsync(5, 250)
            End Using

            ' File deletion errors are ignored, so a file that is already missing still gives a
            ' success result once the row is gone.
            Try
                File.Delete(path)
            Catch ex As Exception

            End Try

            Return New BooleanResult(True)
        Catch ex As Exception
            ' The exception is logged, and the returned result holds only False.
            AppendException2(ex)
            Return New BooleanResult(False)
        End Try
    End Function

    Private Shared Function GetStoryFilePath(storyFolder As String, storyReference As Integer, filename As String) As String
        ' The folder is normalised to end in exactly one separator so that the prefix check cannot
        ' match a sibling folder such as "StoryFiles2".
        Dim folder As String = Path.GetFullPath(storyFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' GetFullPath resolves ".." segments. For example, "a/../../x" becomes "42-a/../../x",
        ' which lands in the folder's parent and fails the check below.
        Dim fullPath As String = Path.GetFullPath(Path.Combine(folder, $"{storyReference.ToInvariantString}-{filename}"))
        If Not fullPath.StartsWith(folder, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException(NameOf(filename))
        Return fullPath
    End Function

    Public Async Function StoryCategoryContainsItemsAsync(category As MyriadDatabaseCore6.News.Database.Category) As Task(Of Boolean) Implements INewsDatabase.StoryCategoryContainsItemsAsync
        ' A missing category, or one with a non-positive reference, returns False without
        ' querying.
        If category Is Nothing OrElse category.Reference <= 0 Then Return False
        EnterMethod2(DebugMode.Database)
        Try
            Using connection As SqlClient.SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True), cmd As New SqlClient.SqlCommand("SELECT TOP 1 [Reference] FROM [Stories] WHERE [Category] = @CategoryID", connection)
                cmd.Parameters.AddWithValue("@CategoryID", category.Reference)
                Dim result As Object = Await cmd.ExecuteScalarRetryAsync(5, 250)
                ' TOP 1 returns a row only if at least one story has this category; with no match
                ' the scalar is Nothing.
                Return (result IsNot Nothing)
            End Using
        Catch ex As Exception
            ' After an exception the category is treated as still holding stories.
            AppendException2(ex)
            Return True
        Finally
            ' Runs on every path, including the early returns inside Try, so each EnterMethod2 is
            ' paired with an exit.
            ExitMethod2(DebugMode.Database)
        End Try
    End Function
End Class
End Namespace
