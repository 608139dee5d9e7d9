' Saves the story priority list to the StoryPriorities table and loads the story and bulletin
' category tables into category trees. The write inserts or updates only edited entries. It then
' deletes every stored row whose ID is not among the supplied entries, so the passed list becomes
' the whole set. Each read loads a whole table into a DataTable and hands it to a fill routine
' that attaches categories under a throwaway root. The root's children are cached in a field and
' also returned. Each method opens its own connection, and any exception comes back inside the
' result object instead of being thrown.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports System.Drawing.Imaging

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements INewsDatabase
    Implements INewsSr6
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Database Methods"
    Public Async Function WriteStoryPrioritiesAsync(priorities As List(Of Category)) As Task(Of BooleanResult) Implements INewsDatabase.WriteStoryPrioritiesAsync
        Dim lst As New List(Of String)
        Try
            Using cnn As SqlConnection = Await GetNewDbConnectionAsync()
                For Each p As Category In priorities
                    If p.IsEdited Then
                        ' A Reference of zero or less marks an entry that is not stored yet. The
                        ' insert batch returns SCOPE_IDENTITY, and that value is written back into
                        ' the entry so the caller sees its new ID.
                        If p.Reference <= 0 Then
                            Using cmd As New SqlCommand("INSERT INTO [StoryPriorities] ([Description],BackColour) VALUES (@Description,@BackColour);SELECT SCOPE_IDENTITY()", cnn)
                                cmd.Parameters.AddWithValue("@Description", p.Description)
                                cmd.Parameters.AddWithValue("@BackColour", p.BackColour)
                                p.Reference = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
                            End Using
                        Else
                            Using cmd As New SqlCommand("UPDATE [StoryPriorities] SET Description = @Description, BackColour = @BackColour WHERE [ID] = @ID", cnn)
                                cmd.Parameters.AddWithValue("@ID", p.Reference)
                                cmd.Parameters.AddWithValue("@Description", p.Description)
                                cmd.Parameters.AddWithValue("@BackColour", p.BackColour)
                                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                            End Using
                        End If
                    End If
                    ' Every entry's reference is collected, whether or not it was edited, so
                    ' unchanged rows survive the delete below. An entry inserted above adds its
                    ' new ID.
                    lst.Add(CStr(p.Reference))
                Next
                ' An empty list would make the NOT IN filter invalid SQL, so in that case every
                ' row is deleted. For example, references 3 and 7 give WHERE [ID] NOT IN (3,7).
                Using cmd As New SqlCommand(If(lst.Count = 0, "DELETE FROM [StoryPriorities]", $"DELETE FROM [StoryPriorities] WHERE [ID] NOT IN ({Join(lst.ToArray, ",")})"), cnn)
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            ' The exception is recorded before it is wrapped in a failed result.
            AppendException(ex)
            Return New BooleanResult(ex)
        End Try
    End Function
#End Region

    Public Async Function ReadStoryCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadStoryCategoriesAsync
        Dim parent As New Category With {.Description = "All Story Categories", .IsExpanded = True}
        Try
            Using cnn As SqlConnection = Await GetNewDbConnectionAsync()
                Using rs As New DataTable
                    Using cmd As New SqlCommand("SELECT * FROM [StoryCategories]", cnn)
                        rs.Load(Await cmd.ExecuteReaderAsync)
                    End Using
                    FillNewsStoryCategoriesFromv4DataTableEx(rs, parent, 0, False)
                End Using
            End Using
            ' Only the root's children are kept; the root just collects the top-level categories.
            _StoryCategories = parent.Categories
        Catch ex As Exception
            ' The cache is cleared on failure so that an earlier read's list is not left in place
            ' after a failed one.
            _StoryCategories = Nothing
            Return New ObjectResult(Of List(Of Category))(ex)
        End Try
        Return New ObjectResult(Of List(Of Category))(_StoryCategories)
    End Function

    Friend Async Function ReadBulletinCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) Implements INewsDatabase.ReadBulletinCategoriesAsync
        Dim parent As New Category With {.Description = "All Story Categories", .IsExpanded = True}
        Try
            Using cnn As SqlConnection = Await GetNewDbConnectionAsync()
                Using rs As New DataTable
                    Using cmd As New SqlCommand("SELECT * FROM [BulletinCategories]", cnn)
                        rs.Load(Await cmd.ExecuteReaderAsync)
                    End Using
                    ' Follows the same flow as the story read, but uses the bulletin fill routine
                    ' and caches into _BulletinCategories.
                    FillNewsCategoriesFromv4DataTableEx(rs, parent, 0, False)
                End Using
            End Using
            _BulletinCategories = parent.Categories
        Catch ex As Exception
            _BulletinCategories = Nothing
            Return New ObjectResult(Of List(Of Category))(ex)
        End Try
        Return New ObjectResult(Of List(Of Category))(_BulletinCategories)
    End Function
End Class
End Namespace
