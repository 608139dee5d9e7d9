' Reads and writes rows of the ContactCategories table. A lookup returns one category's
' Description by Reference, or an empty string when no row matches or any error occurs. A save
' opens a connection and walks the category tree recursively through
' WriteCategoryToConnectionAsync. Only after the whole tree is written does it record a UTC
' modification time and raise ContactCategoriesChanged. Save failures are logged and rethrown to
' the caller.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Async Function ReadCategoryNameAsync(ByVal reference As Integer) As Task(Of String)

#If DEBUGMETHODCALLS Then
        ___BRDebug.EnterMethod2(DebugMode.PrintConsole, "", NameOf(ReadCategoryNameAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 116)
#End If
        ' Stays empty when no row matches or the query throws, so callers cannot tell a missing
        ' category from a failure.
        Dim categoryName As String = ""

        Try

            ' Always passes True here, whereas the write path forwards the caller's silentMode.
            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Using command As SqlCommand = New SqlCommand("SELECT [Description] FROM [ContactCategories] WHERE [Reference] = @Ref", connection)
                    command.Parameters.AddWithValue("@Ref", reference)

                    Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                        If Await reader.ReadAsync = True Then
                            ' VB's & operator treats DBNull as an empty string, so a NULL
                            ' Description yields "" instead of throwing.
                            categoryName = reader("Description") & ""
                        End If

                    End Using
                End Using
            End Using


        Catch ex As Exception
            ' The exception is logged and swallowed, and the method falls through to return
            ' whatever categoryName holds.
            ___BRDebug.AppendException(___BRDebug.DebugMode, ex)

        End Try
#If DEBUGMETHODCALLS Then
        ___BRDebug.ExitMethod2(DebugMode.PrintConsole, "", NameOf(ReadCategoryNameAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 137)
#End If

        Return categoryName

    End Function

    Public Async Function WriteContactCategoryAsync(ByVal theCategory As Category, ByVal silentMode As Boolean) As Task(Of Category)

#If DEBUGMETHODCALLS Then
        ___BRDebug.EnterMethod2(DebugMode.PrintConsole, "", NameOf(WriteContactCategoryAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 149)
#End If

        Try

            ' Rejected before any connection is opened.
            If theCategory Is Nothing Then

                Throw New DirectoryException(My.Resources.DirectoryStringResources.NewCategoryCannotBeNullErrorText)

            End If

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                Await WriteCategoryToConnectionAsync(connection, theCategory)

            End Using

            ' Reached only if the whole recursive write succeeded; the timestamp is recorded
            ' before listeners are notified of the change.
            WriteContactCategoriesLastModifiedDate(DateTime.UtcNow)

            RaiseEvent ContactCategoriesChanged(Me, EventArgs.Empty)

        Catch ex As Exception

            ___BRDebug.Append($"Failed to write Contact category : {ex.Message}", DebugMode.PrintConsole, DebugIndent.None)
            ' Rethrows the original exception, so the timestamp and event are skipped on failure.
            Throw


        Finally
#If DEBUGMETHODCALLS Then
        ___BRDebug.ExitMethod2(DebugMode.PrintConsole, "", NameOf(WriteContactCategoryAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 176)
#End If

        End Try

        ' Returns the same instance, whose Reference and its children's ParentReference may have
        ' been filled in by the write.
        Return theCategory

    End Function


    Private Async Function WriteCategoryToConnectionAsync(ByVal conn As SqlConnection, theCategory As Category) As Task

        Try

            ' A negative Reference skips writing this node, but its children are still written
            ' below.
            If theCategory.Reference > -1 Then

                If theCategory.Reference = 0 Then
                    ' Zero means the category is not yet numbered. It gets the table's highest
                    ' Reference plus one, or 1 on an empty table. For example, if the highest
                    ' Reference is 7, the category becomes 8 and each direct child's
                    ' ParentReference becomes 8.
                    Using fixerCommand As New SqlCommand("Select ISNULL(MAX([Reference]), 0) + 1 FROM [ContactCategories]", conn)
                        theCategory.Reference = CInt(Await fixerCommand.ExecuteScalarAsync())
                        For Each subCategory In theCategory.Categories
                            subCategory.ParentReference = theCategory.Reference
                        Next
                    End Using
                End If


                ' Removes every stored child of this category, so children dropped from the
                ' in-memory list disappear. Children still in the list are written again by the
                ' recursion below.
                Using deleteCommand As SqlCommand = New SqlCommand("DELETE FROM [ContactCategories] WHERE [ParentReference] = @Reference", conn)
                    deleteCommand.Parameters.AddWithValue("@Reference", theCategory.Reference)
                    If Await DatabaseMethods.ExecuteNonQueryRetryAsync(deleteCommand, 5, 250) <> 0 Then
                    End If
                End Using

                ' Upserts keyed on Reference, updating the row if it exists and inserting it
                ' otherwise.
                Using commsCommand As SqlCommand = New SqlCommand("IF EXISTS (SELECT 1 FROM [ContactCategories] WHERE [Reference] = @Reference) UPDATE [ContactCategories] SET [ParentReference]=@ParentReference, [SortKey]=@SortKey, [Description]=@Description WHERE [Reference]=@Reference ELSE INSERT INTO [ContactCategories] ([Reference],[ParentReference],[SortKey],[Description]) VALUES (@Reference, @ParentReference, @SortKey, @Description)", conn)

                    commsCommand.Parameters.AddWithValue("@Reference", theCategory.Reference)
                    commsCommand.Parameters.AddWithValue("@ParentReference", theCategory.ParentReference)
                    commsCommand.Parameters.AddWithValue("@SortKey", theCategory.SortKey)
                    commsCommand.Parameters.AddWithValue("@Description", theCategory.Description)

                    If Await DatabaseMethods.ExecuteNonQueryRetryAsync(commsCommand, 5, 250) <> 0 Then
                    End If
                End Using

            End If

            ' Depth-first: each child is written only after its parent's row and old children are
            ' handled, and a child with Reference 0 gets its own new number in turn.
            For Each categoryChild In theCategory.Categories
                Await WriteCategoryToConnectionAsync(conn, categoryChild)
            Next

        Catch ex As Exception
            Throw

        End Try

    End Function


End Class
