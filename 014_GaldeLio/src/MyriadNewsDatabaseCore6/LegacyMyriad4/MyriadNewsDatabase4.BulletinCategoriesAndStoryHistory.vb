' Saves a tree of bulletin categories and reads a story's edit history from SQL Server. The public
' save passes each top-level category to a recursive upsert helper. All calls share one connection
' and one list, and the helper adds each written reference to that list. The list then builds a
' single delete that removes stored categories missing from the supplied tree, unless a bulletin
' still uses them. The history read copies one story's rows, oldest first, into plain items. Both
' public methods catch failures and return them inside a result object instead of throwing.
#If NETFRAMEWORK Then
Imports System.Data.SqlClient
#Else
Imports Microsoft.Data.SqlClient
#End If
Imports System.ComponentModel

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadMediaEngineCore6.LegacyConfiguration


Namespace MyriadNewsDatabaseCore6.LegacyMyriad4
Partial Public Class MyriadNewsDatabase4
    Implements News.Database.INewsDatabase
    Implements INewsSr6
    Implements INotifyPropertyChanged

#Region " Methods "

    Public Async Function WriteBulletinCategoriesAsync(categories As List(Of News.Database.Category)) As Task(Of BooleanResult) Implements News.Database.INewsDatabase.WriteBulletinCategoriesAsync

        Dim processed As BooleanResult

        ' Null or empty input returns false before any connection opens, so the delete below is
        ' never built from an empty ID list.
        If categories Is Nothing OrElse categories.Count = 0 Then Return New BooleanResult(False)

        ___BRDebug.EnterMethod2(DebugMode.Database, "")

        ' Keep track of the reference values of those categories that exist in the database before this save operation
        Dim existingCatIDs As New List(Of Integer)

        Try

            Using conn As SqlConnection = Await GetNewDbConnectionAsync()
                For Each category As News.Database.Category In categories
                    ' The helper rethrows any failure, so one bad category stops the loop and goes
                    ' to the Catch, and the delete is skipped.
                    processed = Await WriteBulletinCategoryAsync(conn, category, existingCatIDs)
                Next

                ' Now delete any categories not in the supplied list
                Dim catIDs As String =
                    Join(New List(Of String)(From id As Integer In existingCatIDs Select CStr(id)).ToArray, ",")
                ' Example: if categories 3, 7 and 12 were written, catIDs is "3,7,12". Any other
                ' row is deleted unless some Bulletins row's Category still points to it. The IDs
                ' are integers passed through CStr, so the text contains only numbers and commas.
                Dim sql As String =
                    $"DELETE FROM [BulletinCategories] WHERE [ItemNumber] NOT IN ({catIDs}) AND [ItemNumber] NOT IN (SELECT DISTINCT [Category] FROM [Bulletins])"

                Using cmd As New SqlCommand(sql, conn)
                    Await cmd.ExecuteNonQueryRetryAsync
                End Using

            End Using

            Return New BooleanResult(True)

        Catch ex As Exception

            ___BRDebug.AppendException2(ex)
            ' The exception is returned inside the result instead of being thrown, and the Finally
            ' block still logs the exit.
            Return New BooleanResult(ex)

        Finally

            ___BRDebug.ExitMethod2(DebugMode.Database, "")

        End Try

    End Function

    ''' <summary>
    ''' Writes one category, then its descendants depth first, always parent before children. It
    ''' uses the caller's open connection and adds to the caller's list, so every ID in the whole
    ''' tree ends up in one list.
    ''' </summary>
    Private Async Function WriteBulletinCategoryAsync(conn As SqlConnection,
                                                      cat As News.Database.Category,
                                                      existingCatIDs As List(Of Integer)) As Task(Of BooleanResult)
        ' IF EXISTS on ItemNumber picks update or insert inside one statement, so the tree can be
        ' saved again over existing rows without key clashes.
        Const sql As String =
                "IF EXISTS(SELECT [ItemNumber] FROM [BulletinCategories] WHERE [ItemNumber] = @ItemNumber)
                UPDATE [BulletinCategories] SET ParentItemNumber = @ParentItemNumber,
                                             SortKey = @SortKey,
                                             Description = @Description,
                                             BackColour = @BackColour,
                                             ForeColour = @ForeColour,
                                             KillHours = @KillHours,
                                             UserLong = @UserLong,
                                             IconReference = @IconReference WHERE [ItemNumber] = @ItemNumber 
            ELSE 
            INSERT INTO [BulletinCategories] (ItemNumber,ParentItemNumber, SortKey, Description, BackColour, ForeColour, KillHours, UserLong, IconReference)
                                            VALUES 
                                            (@ItemNumber, @ParentItemNumber, @SortKey, @Description, @BackColour, @ForeColour, @KillHours, @UserLong, @IconReference);"

        ___BRDebug.EnterMethod2(DebugMode.Database, "")

        Try

            Using cmd As New SqlCommand(sql, conn)
                With cmd.Parameters
                    .AddWithValue("@ItemNumber", cat.Reference)
                    .AddWithValue("@ParentItemNumber", cat.ParentReference)
                    .AddWithValue("@SortKey", cat.SortKey)
                    .AddWithValue("@Description", cat.Description)
                    .AddWithValue("@BackColour", cat.BackColour)
                    .AddWithValue("@ForeColour", cat.ForeColour)
                    .AddWithValue("@KillHours", cat.KillHours)
                    .AddWithValue("@UserLong", cat.UserLong)
                    .AddWithValue("@IconReference", cat.IconReference)
                End With
                Await cmd.ExecuteNonQueryRetryAsync
            End Using

            ' An ID is recorded only after its row is written; a write that throws ends the whole
            ' save before the delete above runs.
            existingCatIDs.Add(cat.Reference)

            ' Recursion depth matches the depth of the category tree. A child is written only
            ' after its parent's row and ID are in place.
            For Each childCat As News.Database.Category In cat.Categories

                Dim processed As BooleanResult =
                    Await WriteBulletinCategoryAsync(conn, childCat, existingCatIDs)

            Next

        Catch ex As Exception

            ' The bare Throw keeps the original stack trace for the public method's Catch, and the
            ' Finally block still logs the exit.
            Throw

        Finally

            ___BRDebug.ExitMethod2(DebugMode.Database, "")

        End Try

        Return New BooleanResult(True)

    End Function

    Public Async Function ReadStoryEditHistoryAsync(storyReference As Integer) As Task(Of ObjectResult(Of List(Of News.EditHistoryItem))) Implements News.Database.INewsDatabase.ReadStoryEditHistoryAsync

        Dim history As New List(Of News.EditHistoryItem)

        Try

            Using conn As SqlConnection = Await GetNewDbConnectionAsync()

                ' Rows are sorted by ActionDate, so items come back oldest first.
                Using cmd As New SqlCommand("SELECT [ActionDate],[LoginName],[ComputerName],[Notes] FROM [EditHistory] WHERE [ItemReference] = @StoryRef AND [ItemType] = 41 ORDER BY [ActionDate]", conn)

                    cmd.Parameters.AddWithValue("@StoryRef", storyReference)

                    Using dr As SqlDataReader = Await cmd.ExecuteReaderRetryAsync
                        Do While Await dr.ReadAsync

                            ' Each column goes through SafeItem, and the cast result is stored on
                            ' the item. ActionDate becomes TimestampUtc and ComputerName becomes
                            ' LocationName.
                            Dim item As New News.EditHistoryItem With {
                                        .TimestampUtc = CDate(dr.SafeItem("ActionDate")),
                                        .LoginName = CStr(dr.SafeItem("LoginName")),
                                        .LocationName = CStr(dr.SafeItem("ComputerName")),
                                        .Notes = CStr(dr.SafeItem("Notes"))
                                    }
                            history.Add(item)
                        Loop

                    End Using

                End Using

            End Using

        Catch ex As Exception

            ' On any failure, rows already read are dropped and only the exception is returned.
            Return New ObjectResult(Of List(Of News.EditHistoryItem))(ex)

        End Try

        ' A story with no history rows gets a successful result with an empty list, not an error.
        Return New ObjectResult(Of List(Of News.EditHistoryItem))(history)

    End Function

#End Region

End Class
End Namespace
