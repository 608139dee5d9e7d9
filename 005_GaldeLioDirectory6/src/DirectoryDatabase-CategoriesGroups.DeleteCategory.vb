' Deletes a directory category, but only when it is not the root, has no subcategories and has no
' contacts assigned to it. A COUNT query on Contacts guards the delete, and both commands share
' one connection. A successful delete records a new last-modified time for the categories and
' raises ContactCategoriesChanged so listeners can reload.
Imports GaldeLio.Common6
Imports System.Data.SqlClient


Partial Public Class DirectoryDatabase

    Public Async Function DeleteCategoryAsync(theCategory As Category, silentMode As Boolean) As Task(Of Boolean)

        ___BRDebug.EnterMethod2()

        ' A null category is treated as nothing to delete and reports success instead of throwing.
        If theCategory Is Nothing Then
            ___BRDebug.ExitMethod2(, My.Resources.DirectoryStringResources.CategoryIsNullErrorText)
            Return True
        End If

        ' A reference of zero or less marks the root category, which can never be removed.
        If theCategory.Reference <= 0 Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.CannotDeleteRootCategoryErrorText)
        End If

        ' Only leaf categories may be deleted; this check uses the in-memory Categories
        ' collection, not the database.
        If theCategory.Categories.Count <> 0 Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.CannotDeleteCategoryWithSubCategoriesErrorText)
        End If

        Try
            Dim result As Boolean

            Using cn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                Dim cm As New SqlCommand("SELECT COUNT([Reference]) FROM [Contacts] WHERE [Category] = @Reference", cn)
                Using cm

                    cm.Parameters.AddWithValue("@Reference", theCategory.Reference)

                    Dim o = Await DatabaseMethods.ExecuteScalarRetryAsync(cm, 5, 250)

                    Dim c = CType(o, Integer)

                    ' Any assigned contact blocks the delete, and the count is included in the
                    ' error message.
                    If c > 0 Then
                        Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.CategoryCannotBeDeletedUsersAssignedErrorText, c))
                    End If

                End Using

                Dim cm2 As New SqlCommand("DELETE FROM [ContactCategories] WHERE [Reference] = @Reference", cn)
                Using cm2

                    cm2.Parameters.AddWithValue("@Reference", theCategory.Reference)

                    Dim an = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cm2, 5, 250)

                    ' Success means exactly one row was removed; zero rows, for example when the
                    ' category is already gone, yields False.
                    result = (an = 1)
                End Using

            End Using

            ' Runs after the connection is disposed and even when result is False, so listeners
            ' are notified regardless.
            WriteContactCategoriesLastModifiedDate(DateTime.UtcNow)

            RaiseEvent ContactCategoriesChanged(Me, EventArgs.Empty)

            Return result

        Catch ex As Exception
            ___BRDebug.Append(String.Format(My.Resources.DirectoryStringResources.FailedToDeleteCategoryErrorText, ex.Message))
            Throw
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

End Class
