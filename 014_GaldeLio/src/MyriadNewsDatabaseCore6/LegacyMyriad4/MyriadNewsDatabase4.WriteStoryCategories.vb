' Saves a tree of news story categories to the StoryCategories table and then prunes stale rows.
' WriteStoryCategoriesAsync opens one connection and passes each top-level category to
' WriteStoryCategoryAsync. That method upserts the row, writes the resulting ItemNumber back onto
' the Category, appends it to a shared ID list and recurses into the children. Once the whole tree
' is written, the ID list drives a single DELETE of rows that were neither saved in this call nor
' used by any story. An exception anywhere in the recursion reaches the outer catch and is
' returned as a failed BooleanResult.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News.Database

Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4

    Public Async Function WriteStoryCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult) Implements INewsDatabase.WriteStoryCategoriesAsync

        ' A null or empty list fails before any database work. It also ensures at least one ID is
        ' collected, so the NOT IN list below is never empty.
        If categories Is Nothing OrElse categories.Count = 0 Then Return New BooleanResult(False, New ArgumentException("categories"))

        ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "WriteStoryCategoriesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Legacy\MyriadNewsDatabase4.vb", 1835)

        ' Filled by the recursive writer with the ItemNumber of every category saved, children
        ' included.
        Dim categoryIDs As New List(Of Integer)

        Try
            ' The same connection serves every upsert and the final prune.
            Using conn As SqlConnection = Await Me.GetNewDbConnectionAsync

                For Each cat In categories
                    Await Me.WriteStoryCategoryAsync(conn, cat, categoryIDs)
                Next

                ' Delete any categories not on our list but BUT also not used by any Stories.
                ' Terms shouldn't disappear out from under the Story unless the Station changes entirely. 

                Dim s As String = Join((New List(Of String)(From id In categoryIDs Select CStr(id))).ToArray, ",")

                ' The integer IDs are joined straight into the statement text. For example, IDs 3,
                ' 7 and 12 give NOT IN (3,7,12). A row missing from the list still survives while
                ' any Stories.Category refers to it.
                Dim sql As String = String.Format("DELETE FROM [StoryCategories] WHERE [ItemNumber] NOT IN ({0}) AND [ItemNumber] NOT IN (SELECT DISTINCT [Category] FROM [Stories])", s)

                Using cmd As New SqlCommand(sql, conn)
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                End Using

            End Using

            Return New BooleanResult(True)

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            ' Also reached when a nested WriteStoryCategoryAsync call throws, so a partly written
            ' tree skips the prune.
            Return New BooleanResult(ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "WriteStoryCategoriesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Legacy\MyriadNewsDatabase4.vb", 1864)
        End Try

    End Function

    ''' <summary>
    ''' Writes one category and its children on the caller's connection. A failure is thrown on,
    ''' so it ends the whole save before the prune.
    ''' </summary>
    Private Async Function WriteStoryCategoryAsync(conn As SqlConnection, cat As Category, catIDs As List(Of Integer)) As Task(Of BooleanResult)

        ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "WriteStoryCategoryAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Legacy\MyriadNewsDatabase4.vb", 1871)

        Try


            ' Updates the row if the ItemNumber exists. Otherwise it inserts a new row, which gets
            ' an identity value, and returns that value through @ItemNumber. DefaultCategoryKey is
            ' written only on insert.
            Using cmd As New SqlCommand("IF EXISTS(SELECT [ItemNumber] FROM [StoryCategories] WHERE [ItemNumber] = @ItemNumber)
                UPDATE [StoryCategories] SET ParentItemNumber = @ParentItemNumber,
                                             SortKey = @SortKey,
                                             Description = @Description,
                                             BackColour = @BackColour,
                                             ForeColour = @ForeColour,
                                             KillHours = @KillHours,
                                             UserLong = @UserLong,
                                             IconReference = @IconReference WHERE [ItemNumber] = @ItemNumber 
            ELSE 
            BEGIN
            INSERT INTO [StoryCategories] (ParentItemNumber, DefaultCategoryKey, SortKey, Description, BackColour, ForeColour, KillHours, UserLong, IconReference)
                                            VALUES 
                                            (@ParentItemNumber, @DefaultCategoryKey, @SortKey, @Description, @BackColour, @ForeColour, @KillHours, @UserLong, @IconReference);
            SET @ItemNumber = SCOPE_IDENTITY();
            END", conn)

                With cmd.Parameters
                    ' InputOutput lets one parameter carry the lookup key in and, after an insert,
                    ' the new identity out. For example, a Reference with no matching row comes
                    ' back as the new key, such as 42.
                    .AddWithValue("@ItemNumber", cat.Reference).Direction = ParameterDirection.InputOutput
                    .AddWithValue("@DefaultCategoryKey", cat.DefaultCategoryKey)
                    .AddWithValue("@ParentItemNumber", cat.ParentReference)
                    .AddWithValue("@SortKey", cat.SortKey)
                    .AddWithValue("@Description", cat.Description)
                    .AddWithValue("@BackColour", cat.BackColour)
                    .AddWithValue("@ForeColour", cat.ForeColour)
                    .AddWithValue("@KillHours", cat.KillHours)
                    .AddWithValue("@UserLong", cat.UserLong)
                    .AddWithValue("@IconReference", cat.IconReference)

                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                    ' Mutates the caller's Category, so the new key is visible to the children
                    ' below and to the caller.
                    cat.Reference = CInt(.Item("@ItemNumber").Value)

                End With

            End Using

            ' Keep track of the StoryCategory ItemNumbers (IDs) that we've saved; we'll need them later when we do our pruning of 
            ' stale categories (it will filter them out of the SQL query string).

            catIDs.Add(cat.Reference)

            For Each child As Category In cat.Categories
                ' Set only after the parent is saved, so a newly inserted parent's identity is
                ' known before its children are written.
                child.ParentReference = cat.Reference
                Await Me.WriteStoryCategoryAsync(conn, child, catIDs)
            Next

        Catch ex As Exception
            ' Rethrown so the outer method's catch handles the failure; the Finally exit logging
            ' still runs.
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "WriteStoryCategoryAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadNewsDatabaseCore6\Legacy\MyriadNewsDatabase4.vb", 1915)
        End Try

        ' Reached only without an exception. The outer method ignores this value and sees failures
        ' only as exceptions.
        Return New BooleanResult(True)

    End Function

End Class
End Namespace
