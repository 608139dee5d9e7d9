' Reads story-category information from the news SQL database and from an in-memory icon table.
' Each query method opens its own connection, runs one scalar command through the retrying helper
' and disposes both with Using blocks. The count rethrows any failure, while the in-use check
' returns failures inside its BooleanResult.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Structures

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase : Implements INotifyPropertyChanged, INewsDatabase

    ''' <summary>
    ''' Get a count of all the categories
    ''' </summary>
    Public Async Function GetStoryCategoryCountAsync() As Task(Of Integer) Implements INewsDatabase.GetStoryCategoryCountAsync

        ' Paired with the ExitMethod2 call in Finally, so entry and exit are traced even when the
        ' query throws.
        ___BRDebug.EnterMethod2(DebugMode.System, "", "GetStoryCategoryCountAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Categories.vb", 644)

        Try

            ' Connects by _DatabaseName through shared settings, unlike the in-use check, which
            ' calls GetNewDbConnectionAsync.
            Using c As SqlConnection = Await SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(_DatabaseName, True)

                Using cmd As New SqlCommand("SELECT COUNT([Reference]) FROM [StoryCategories]", c)

                    ' COUNT always yields one row, so an empty table gives 0.
                    Return CInt(Await cmd.ExecuteScalarRetryAsync(5, 250))

                End Using

            End Using

        Catch ex As Exception

            ' A bare Throw keeps the original stack trace.
            Throw

        Finally

            ___BRDebug.ExitMethod2(DebugMode.System, "", "GetStoryCategoryCountAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\News\NewsDatabase-Categories.vb", 659)

        End Try

    End Function

    ''' <summary>
    ''' Check to see if a category is referenced in any story
    ''' </summary>
    Public Async Function IsNewsCategoryInUseAsync(category As Integer) As Task(Of BooleanResult) Implements INewsDatabase.IsNewsCategoryInUseAsync
        Try

            Using c As SqlConnection = Await GetNewDbConnectionAsync()
                Using cmd As New SqlCommand("SELECT TOP 1 ([Reference]) FROM [Stories] WHERE [Category] = @Cat", c)

                    cmd.Parameters.AddWithValue("@Cat", category)
                    ' TOP 1 stops at the first match; with no matching story the scalar is
                    ' Nothing.
                    Dim res = Await cmd.ExecuteScalarRetryAsync(5, 250)

                    ' For example, category 7 with no stories gives Nothing, so the result is
                    ' False.
                    Return New BooleanResult(res IsNot Nothing)

                End Using
            End Using

        Catch ex As Exception

            ' Errors are not thrown here, so callers must check the result for a failure.
            Return New BooleanResult(ex)

        End Try

    End Function

    ''' <summary>
    ''' Get a dictionary of the category icons
    ''' </summary>
    Public Async Function GetCategoryIcons() As Task(Of ObjectResult(Of Dictionary(Of String, Byte()))) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.GetCategoryIcons

        ' Makes the Async method await something, although no database work is done.
        Await Task.CompletedTask
        Return New ObjectResult(Of Dictionary(Of String, Byte()))(_CategoryIcons)

    End Function

End Class
End Namespace
