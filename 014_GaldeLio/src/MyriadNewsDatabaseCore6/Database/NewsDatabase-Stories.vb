' Computes the next reference number for a new story category under a given parent by taking the
' largest existing reference and adding one. Failures are logged through the debug helper and
' rethrown, and the exit call in Finally runs on both paths.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports System.Data.SqlClient
Imports System.Math

Namespace MyriadNewsDatabaseCore6.Database
Partial Public Class NewsDatabase

    Async Function GetNextChildStoryCategoryReference(ByVal [category] As Category, ByVal silentMode As Boolean) As Task(Of Integer)

        ___BRDebug.EnterMethod2()

        Try

            Using con As SqlConnection = Await FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Dim sql As String

                ' * We want the MAx referece, but it cannot be located if the parent is zero *
                sql = "SELECT ISNULL((SELECT MAX([Reference]) FROM [StoryCategories] WHERE [ParentReference] = @ParentRef), (SELECT ISNULL(MAX([Reference]),1) FROM [StoryCategories]))"

                Using cmd As New SqlCommand(sql, con)
                    cmd.Parameters.AddWithValue("@ParentRef", [category].ParentReference)
                    Dim result As Object = Await cmd.ExecuteScalarRetryAsync(5, 250)
                    Return CInt(Val(result) + 1)
                End Using

            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Throw
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

End Class
End Namespace
