' Reads story data from SQL Server for the news database: a private lookup returns one story's
' summary fields, and a public method returns that story's edit history. Both open a new
' connection through GetNewDbConnectionAsync, run a parameterized query through
' DatabaseMethods.ExecuteReaderRetryAsync with the arguments 5 and 250, and map columns with
' DatabaseMethods.SafeItem and its fallback values. They handle failure differently: the info
' lookup lets exceptions reach the caller, while the history read returns either the list or the
' exception inside an ObjectResult.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports GaldeLio.MyriadNewsDatabaseCore6.DTOs
Imports System.Threading.Tasks

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Journaling
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Stages
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase
    Implements INewsDatabase

#Region "Read - Story Info"

    ''' <summary>
    ''' read a story's info
    ''' </summary>
    ''' <param name="reference">the stories reference</param>
    ''' <param name="guid">the stories guid</param>
    ''' <returns>StoryInfo</returns>
    Private Async Function ReadStoryInfoAsync(ByVal reference As Integer, ByVal guid As Guid) As Task(Of StoryInfo)

        ' Created before the query, so when no row matches, the caller gets this default StoryInfo
        ' rather than Nothing.
        Dim result As New StoryInfo

        Dim cmdText As String = "SELECT [Reference],[GUID],[Author],[ApprovedBy],[Used],[Title],[Category],[CreateDateUtc],[LastModifiedUtc] FROM [Stories]"

        ' set up the SQL command filter
        If reference > 0 Then
            ' A positive reference always wins, so a call with 12 and any guid filters by
            ' reference. Only a reference of zero or below falls back to the guid.
            cmdText += " WHERE Reference = @StoryRef"
        Else
            cmdText += " WHERE Guid = @Guid"
        End If

        Try
            Using connection As SqlConnection = Await GetNewDbConnectionAsync()

                Using cmd As New SqlCommand(cmdText, connection)

                    ' This test has to match the one that built cmdText, or the query would name a
                    ' parameter that is never supplied.
                    If reference > 0 Then
                        cmd.Parameters.AddWithValue("@StoryRef", reference)
                    Else
                        cmd.Parameters.AddWithValue("@GUID", guid)
                    End If

                    Using dr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)

                        ' Only the first row is read. With no row, every field keeps its default.
                        If Await dr.ReadAsync Then
                            result.Reference = DatabaseMethods.SafeItem(Of Integer)(dr, "Reference", 0)
                            result.Author = DatabaseMethods.SafeItem(dr, "Author", Nothing)
                            result.ApprovedBy = DatabaseMethods.SafeItem(dr, "ApprovedBy", Nothing)
                            result.Used = DatabaseMethods.SafeItem(dr, "Used", Nothing)
                            result.Title = DatabaseMethods.SafeItem(dr, "Title", Nothing)
                            ' A missing Category column yields 1 rather than 0.
                            result.Category = DatabaseMethods.SafeItem(Of Integer)(dr, "Category", 1)
                            ' note that this is safe against a column not existing in the result set, but it doesn't check for any other type.
                            Dim possibleCreationDate As Date = Date.UtcNow
                            ' Both dates fall back to the same captured instant. A row lacking
                            ' both columns therefore gets equal created and modified times.
                            result.CreatedDateUtc = DatabaseMethods.SafeItem(Of Date)(dr, "CreateDateUtc", possibleCreationDate)
                            result.LastModifiedDateUtc = DatabaseMethods.SafeItem(Of Date)(dr, "LastModifiedUtc", possibleCreationDate)
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
        ' Any failure in connecting or reading is passed on to the caller.
        Return result
    End Function

#End Region

#Region "Journaling List"

    ''' <summary>
    ''' read a stories Journal List
    ''' </summary>
    Public Async Function ReadStoryEditHistoryAsync(ByVal storyReference As Integer) As Task(Of ObjectResult(Of List(Of EditHistoryItem))) _
        Implements INewsDatabase.ReadStoryEditHistoryAsync

        ' Stays empty when the story has no history, and is then returned as a successful result.
        Dim terminalMessageList As New List(Of EditHistoryItem)

        Try
            Using connection As SqlConnection = Await GetNewDbConnectionAsync()

                ' The story reference is a parameter, but the item type 41 is formatted into the
                ' SQL text as a constant. Rows come back oldest first.
                Using cmd As New SqlCommand(String.Format("SELECT [ActionDateUtc],[LoginName],[ComputerName],[Notes] FROM [EditHistory] WHERE [ItemReference] = @StoryRef AND [ItemType] = {0} ORDER BY [ActionDateUtc]", 41), connection)

                    cmd.Parameters.AddWithValue("@StoryRef", storyReference)
                    Using dr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)

                        While Await dr.ReadAsync
                            Dim line As New EditHistoryItem With {
                                .TimestampUtc = CDate(DatabaseMethods.SafeItem(dr, "ActionDateUtc", Nothing)),
                                .LoginName = DatabaseMethods.SafeItem(dr, "LoginName", Nothing),
                                .LocationName = DatabaseMethods.SafeItem(dr, "ComputerName", Nothing),
                                .Notes = DatabaseMethods.SafeItem(dr, "Notes", Nothing)
                            }
                            terminalMessageList.Add(line)
                        End While
                    End Using
                End Using
            End Using
            ' The return sits inside the Try, so only a fully read list is reported as success.
            Return New ObjectResult(Of List(Of EditHistoryItem))(terminalMessageList)

        Catch ex As Exception
            ' Errors are returned rather than thrown, so callers must check the ObjectResult
            ' instead of relying on a catch.
            Return New ObjectResult(Of List(Of EditHistoryItem))(ex)
        End Try
    End Function

#End Region

End Class
End Namespace
