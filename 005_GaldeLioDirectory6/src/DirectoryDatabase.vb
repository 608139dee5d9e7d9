' Opens the default directory database, first probing for a connection to decide whether it
' already exists. An existing database has its server settings validated and is opened with
' AutoCreateEnum.Never. A missing one is created with AutoCreateEnum.Always only when the caller
' allows it.
Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DataModels
Imports GaldeLio.Common6.PasswordOptions
Imports GaldeLio.Common6.StringFormatting
Imports System.Data.SqlClient
Imports Newtonsoft.Json

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    Public Async Function OpenDefaultDatabaseAsync(allowAutoCreate As Boolean, silentMode As Boolean) As Task(Of Boolean)

        ___BRDebug.EnterMethod2()

        ' Starts True so that a failed probe, whether it throws or returns Nothing, counts as a
        ' missing database.
        Dim autoCreate = True

        Try
            ' The probe always passes True for silentMode, whatever the caller requested.
            Using cn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                If cn IsNot Nothing Then
                    autoCreate = False
                End If
            End Using
        Catch ex As Exception
            ___BRDebug.Append($"Failed to open db connection : {ex.Message}")
        End Try

        Try

            If autoCreate Then
                If allowAutoCreate = False Then
                    ' This exception is caught below, logged and rethrown to the caller.
                    Throw New DirectoryException(My.Resources.DirectoryStringResources.DirectoryDatabaeNotFoundText)
                End If
            Else
                Await ValidateSqlServerSettingsAsync(SqlConnectionSettings)
            End If

            Return Await OpenDatabaseAsync(DatabaseName, If(autoCreate, AutoCreateEnum.Always, AutoCreateEnum.Never), silentMode)

        Catch ex As Exception
            ___BRDebug.AppendException(___BRDebug.DebugMode, ex)
            Throw
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

End Class
