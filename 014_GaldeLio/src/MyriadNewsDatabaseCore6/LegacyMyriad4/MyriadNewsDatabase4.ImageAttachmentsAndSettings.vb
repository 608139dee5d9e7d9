Imports System.ServiceModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.LegacyMyriad4

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4

#Region "Stories"

#Region "Attachments"

    Public Async Function ReadStoryImageAttachmentInfosAsync(storyReference As Integer) As Task(Of ObjectResult(Of List(Of String))) Implements INewsDatabase.ReadStoryImageAttachmentInfosAsync
        Dim result As New List(Of String)
        Try
            Using cn = Await GetNewDbConnectionAsync()
                Using cm As New SqlClient.SqlCommand("SELECT * FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef ORDER BY [Position]", cn)
                    cm.Parameters.AddWithValue("@StoryRef", storyReference)
                    Using sr = Await DatabaseMethods.ExecuteReaderRetryAsync(cm, 5, 250)
                        Do While Await sr.ReadAsync
                            result.Add(DatabaseMethods.SafeItem(sr, "ImageFilename", CStr(Nothing)))
                        Loop
                    End Using
                End Using
            End Using
            Return New ObjectResult(Of List(Of String))(result)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of String))(New List(Of String), ex)
        End Try
    End Function

    Public Async Function ReadStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of ObjectResult(Of Byte())) Implements INewsDatabase.ReadStoryImageAttachmentAsync
        Await Task.CompletedTask
        Dim path As String = IO.Path.Combine(_FileLocations.News, "StoryFiles", $"{ToInvariantString(storyReference)}-{filename}")
        If Not IO.File.Exists(path) Then Return New ObjectResult(Of Byte())({}, New IO.FileNotFoundException())
        Return New ObjectResult(Of Byte())(IO.File.ReadAllBytes(path))
    End Function

    Public Async Function DeleteStoryImageAttachmentAsync(storyReference As Integer, filename As String) As Task(Of BooleanResult) Implements INewsDatabase.DeleteStoryImageAttachmentAsync
        If storyReference <= 0 Then Return New BooleanResult(False, New ArgumentException(NameOf(storyReference)))
        If String.IsNullOrWhiteSpace(filename) Then Return New BooleanResult(False, New ArgumentException(NameOf(filename)))
        Using cn = Await GetNewDbConnectionAsync()
            Using cmd As New SqlClient.SqlCommand("DELETE FROM [StoryAttachments] WHERE [StoryReference] = @StoryRef AND [ImageFilename] = @Filename", cn)
                cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                cmd.Parameters.AddWithValue("@Filename", filename)
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
            End Using
        End Using
        Dim path As String = IO.Path.Combine(_FileLocations.News, "StoryFiles", $"{ToInvariantString(storyReference)}-{filename}")
        Try
            IO.File.Delete(path)
        Catch ex As Exception
        End Try
        Return New BooleanResult(True)
    End Function

#End Region

#End Region

#Region "Settings"

    Public Async Function GetDatabaseSettingsAsync() As Task(Of ObjectResult(Of NewsDatabaseSettings)) Implements INewsDatabase.GetDatabaseSettingsAsync
        Await Task.CompletedTask
        Return New ObjectResult(Of NewsDatabaseSettings)(DatabaseSettings)
    End Function

    Public Async Function WriteDatabaseSettingsAsync(settings As NewsDatabaseSettings) As Task(Of BooleanResult) Implements INewsDatabase.WriteDatabaseSettingsAsync
        Try
            Await WriteDatabaseSettingsInternalAsync(settings)
            DatabaseSettings = settings
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False, ex)
        End Try
    End Function

#End Region

End Class
End Namespace
