' Replaces, seeds and re-parents rows of the ContactCategories table. WriteContactCategoriesAsync
' rebuilds the whole table in one read-committed transaction scope: it deletes every row, writes
' each supplied category through WriteCategoryToConnectionAsync, then stamps the last-modified
' time before completing the scope. InsertDefaultGeneralContactsCategoryAsync adds the reference 1
' row only if it is absent. MoveCategoryAsync changes one row's parent and also stamps the
' last-modified time. Each method opens its own connection through SqlConnectionSettings.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods

Partial Public Class DirectoryDatabase

#Region "Database - Categories"

    Public Async Function WriteContactCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult)
#If DEBUG Then
        Const DebugMode As DebugMode = Common6.DebugMode.Database
        EnterMethod(DebugMode)
        If Not HasItems(categories) Then ExitMethod(DebugMode, "No Categories supplied")
#End If
        Try
            ' The delete and the re-inserts share this scope, so a failure before Complete rolls
            ' the table back to its previous rows rather than leaving it empty or partly written.
            Using theScope = CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                Using theConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                    'By Right we should lock the table to prevent simultaneous updates from another source
                    Using theCommand As New SqlCommand("DELETE FROM [ContactCategories]", theConnection)
                        If Await theCommand.ExecuteNonQueryAsync Then
                            'deleted ok or table is empty so contunue 
                        End If
                    End Using

                    ' Categories are written in list order on the same connection, inside the same
                    ' scope.
                    For Each theCategory In categories
                        Await WriteCategoryToConnectionAsync(theConnection, theCategory)
                    Next
                End Using

                ' If stamping throws, Complete is skipped and the delete and inserts are rolled
                ' back too.
                WriteContactCategoriesLastModifiedDate(Date.UtcNow)

                theScope.Complete()
            End Using

            ' Failures from the delete, the writes, the stamp or disposing the scope are caught
            ' below and come back as a failed BooleanResult carrying the exception, not thrown to
            ' the caller.
            Return New BooleanResult(True)

        Catch ex As Exception
#If DEBUG Then
            Dim errorMessage = ReportError(My.Resources.DirectoryStringResources.WritingContactCategoriesToTheDatabaseErrorText, ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = errorMessage}
#Else
            Return New BooleanResult(ex)
#End If
        Finally
#If DEBUG Then
            ExitMethod(DebugMode)
#End If
        End Try
    End Function

    Private Async Function InsertDefaultGeneralContactsCategoryAsync(silentMode As Boolean) As Task(Of Boolean)
#If DEBUG Then
        Const DebugMode As DebugMode = Common6.DebugMode.Database
        EnterMethod(DebugMode)
#End If
        Try
            Using theConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                ' Raising here sends a missing connection through the same catch, so it is
                ' reported and the method returns False.
                If theConnection Is Nothing Then Throw New ArgumentException(My.Resources.DirectoryStringResources.NewConnectionCouldNotBeCreatedErrorText)

                ' The existence check makes this repeatable: calling it twice still leaves a
                ' single row with reference 1, whose parent is 0.
                Dim sqlFragment = <sql>IF NOT EXISTS (SELECT [Reference] FROM [ContactCategories] WHERE Reference = 1)
                        INSERT INTO [ContactCategories] (Reference, ParentReference, SortKey, Description) VALUES (@Reference,@ParentReference, @SortKey, @Description)
                      </sql>

                Using theCommand As New SqlCommand(sqlFragment.Value, theConnection)
                    With theCommand.Parameters
                        .AddWithValue("@Reference", 1)
                        .AddWithValue("@ParentReference", 0)
                        .AddWithValue("@SortKey", 0)
                        .AddWithValue("@Description", "General Contacts")
                    End With
                    ' The success flag from the retrying execute becomes the method's result.
                    Return Await ExecuteNonQueryRetryAsync(theCommand, 8, 250)
                End Using
            End Using

        Catch ex As Exception
            ReportError(My.Resources.DirectoryStringResources.CreatingDefaultContactsCategoryErrorText, ex, silentMode, False)
            Return False
        Finally
#If DEBUG Then
            ExitMethod(DebugMode)
#End If
        End Try
    End Function

    Public Async Function MoveCategoryAsync(theCategory As Category, newParent As Category, silentMode As Boolean) As Task
        ' Guard clauses return silently. A category with reference 0 is never moved. A parent with
        ' reference 0 is allowed, but a negative one is not. Moving category 5 onto itself, or
        ' onto 2 when its parent is already 2, never reaches the database.
        If theCategory Is Nothing OrElse newParent Is Nothing Then Exit Function
        If theCategory.Reference < 1 Then Exit Function
        If theCategory.Reference = newParent.Reference Then Exit Function
        If newParent.Reference < 0 Then Exit Function
        If theCategory.ParentReference = newParent.Reference Then Exit Function

        Try
            Using theConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using theCommand As New SqlCommand("UPDATE [ContactCategories] SET [ParentReference] = @ParentRef WHERE [Reference] = @Ref", theConnection)
                    theCommand.Parameters.AddWithValue("@ParentRef", newParent.Reference)
                    theCommand.Parameters.AddWithValue("@Ref", theCategory.Reference)
                    Await ExecuteNonQueryRetryAsync(theCommand, 5, 250)
                    ' The stamp is written once the retrying update call has returned, on the same
                    ' connection's lifetime.
                    WriteContactCategoriesLastModifiedDate(Date.UtcNow)
                End Using
            End Using

        Catch ex As Exception
            ' Errors are rethrown unchanged. silentMode only affects how the connection is
            ' obtained.
            Throw
        End Try
    End Function

#End Region

End Class
