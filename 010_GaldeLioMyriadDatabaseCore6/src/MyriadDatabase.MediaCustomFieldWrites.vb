' Replaces the whole set of media custom field type rows in one transaction, and repairs media
' rows that share a GUID by giving each duplicate after the first a fresh GUID. The write method
' deletes the existing rows, then inserts every supplied item through one reused parameterised
' command, and commits only when the scope is completed. The GUID check reads the duplicate rows
' ordered by GUID and then MediaId, may ask the user before changing anything, and then walks the
' list keeping the first row of each group and updating the rest. Both methods report failures
' through ReportError and return a BooleanResult.
Imports GaldeLio.Common6
Imports System.Data.SqlClient
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDirectory6
Imports System.Transactions
Imports System.ComponentModel
Imports SecretsFile
Imports System.Text.RegularExpressions
Imports Tools = System.Array
Imports LicensingCore6
Imports System.Windows
Imports GaldeLio.MyriadPublicDataCore
Imports GaldeLio.MultiMedia6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Media"

    Public Async Function WriteMediaCustomFieldTypesAsync(fields As List(Of MediaCustomFieldType)) As Task(Of BooleanResult)
        EnterMethod()
        ' A null or empty list returns a failure before any database work, so the existing field
        ' types are not deleted.
        If HasItems(fields) = False Then
            Dim sFailMessage As String = "No fieldType supplied"
            ExitMethod(sFailMessage)
            Return New BooleanResult With {.FailMessage = My.Resources.DatabaseResources.NoMediaCustomFieldTypesSuppliedText}
        End If
        Try
            ' The delete and the inserts share this scope, so if an exception escapes before
            ' Complete, disposing the scope rolls the work back and the table is not left empty.
            Using scope = CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                Using dbConnection As SqlConnection = Await GetNewDbConnectionAsync(False)
                    Try
                        ' Every existing row is removed, so the table ends up holding exactly the
                        ' supplied list.
                        Using dbcommand As New SqlCommand("DELETE FROM [MediaCustomFieldTypes]", dbConnection)
                            Await dbcommand.ExecuteNonQueryAsync
                        End Using
                        ' The parameters are created once, and their values are overwritten for
                        ' each item in the loop below.
                        Using dbcommand As New SqlCommand("INSERT INTO [MediaCustomFieldTypes] ([FieldType], [Description], [FieldValueType]) VALUES(@FieldType,@Description,@FieldValueType)", dbConnection)
                            dbcommand.Parameters.Add("@FieldType", SqlDbType.Int)
                            dbcommand.Parameters.Add("@Description", SqlDbType.NVarChar)
                            dbcommand.Parameters.Add("@FieldValueType", SqlDbType.Int)
                            For Each firstLevelFieldType As MediaCustomFieldType In fields
                                dbcommand.Parameters("@FieldType").Value = firstLevelFieldType.FieldType
                                dbcommand.Parameters("@Description").Value = firstLevelFieldType.Description
                                dbcommand.Parameters("@FieldValueType").Value = CInt(firstLevelFieldType.FieldValueType)
                                Dim rowsUpdated As Integer = Await dbcommand.ExecuteNonQueryAsync
                                ' An insert that affects no rows is only logged; the loop
                                ' continues and the method still reports success.
                                If rowsUpdated <= 0 Then
                                    Append($"Failed to write MediaCustomFieldTypes {firstLevelFieldType.ToString}", DebugMode.Information, DebugIndent.None)
                                End If
                            Next
                        End Using
                        ' This must come after the last insert, because the scope commits on
                        ' disposal only if it has been completed.
                        scope.Complete()
                        ExitMethod("Success")
                        Return New BooleanResult(True)
                    Catch ex As Exception
                        Dim reportErrorMessage As String = ReportError($"writing the MediaCustomFieldTypes to the database", ex, True, False)
                        ExitMethod("failed")
                        Return New BooleanResult(reportErrorMessage, ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' This outer handler catches failures in creating the scope or connection, and
            ' anything that escapes the inner handler.
            Dim reportErrorMessage As String = ReportError("getting a database connection to write the MediaCustomFieldTypes", ex, True, False)
            ExitMethod("failed")
            Return New BooleanResult(reportErrorMessage, ex)
        End Try
    End Function

    Private Async Function CheckMediaIdGuidsAsync(silentMode As Boolean) As Task(Of BooleanResult)
        EnterMethod()
        ' When Azure storage is connected, silent mode is forced on, so no message boxes are shown
        ' and errors are reported silently.
        If AzureStorage.IsConnected = True Then
            silentMode = True
        End If
        Try
            Using dbConnection As SqlConnection = Await GetNewDbConnectionAsync(False)
                ' The query returns only rows whose Guid occurs more than once. Ordering by Guid
                ' then MediaId puts equal GUIDs next to each other, lowest MediaId first, which
                ' the update loop relies on.
                Dim dbCommandString As String =
"SELECT m.MediaId, m.Guid
FROM [dbo].[Media] AS m
WHERE m.Guid IN (
    SELECT Guid
    FROM [dbo].[Media]
    GROUP BY Guid
    HAVING COUNT(*) > 1
)
ORDER BY m.Guid,m.MediaId;"

                Dim mediaItemsGuidsList As New List(Of (MediaId As Integer, Guid As Guid))
                Using dbCommand As New SqlCommand(dbCommandString, dbConnection)
                    Try
                        Using mediaItemsDataReader As SqlDataReader = Await dbCommand.ExecuteReaderAsync
                            ' With no duplicates there is nothing to repair, so the method
                            ' succeeds without prompting the user.
                            If mediaItemsDataReader.HasRows = False Then
                                ExitMethod("No duplicate GUIDs found")
                                Return New BooleanResult(True)
                            End If
                            Do While Await mediaItemsDataReader.ReadAsync = True
                                mediaItemsGuidsList.Add((SafeItem(Of Integer)(mediaItemsDataReader, "MediaId", 0), SafeItem(Of Guid)(mediaItemsDataReader, "Guid", Guid.Empty)))
                            Loop
                        End Using
                    Catch ex As Exception
                        Dim reportErrorMessage As String = ReportError(My.Resources.DatabaseResources.ReadingMediaInfoFromDatabaseToCheckGuidsText, ex, silentMode)
                        ExitMethod("Failed To read")
                        Return New BooleanResult(reportErrorMessage, ex)
                    End Try
                End Using
                Append($"Found {mediaItemsGuidsList.Count} media items that need guid uniqueifying", DebugMode.Information, DebugIndent.None)
                ' In interactive mode, the user must confirm before anything is changed. Answering
                ' No, which is the default button, returns FalseResult and leaves every row
                ' untouched.
                If silentMode = False Then
                    If HelperWpf.TopMostMessageBox.Show(My.Resources.DatabaseResources.WayThatGuidInformationStoredOnMediawallHasChangedInfoText,
                                              GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        Return BooleanResult.FalseResult
                    End If
                End If
                ' Each row whose Guid differs from the previous row's Guid is kept and becomes the
                ' new reference. For example, the rows (5,A),(9,A),(12,A),(3,B),(7,B) keep A on 5
                ' and B on 3, while 9, 12 and 7 get new GUIDs, giving totalUpdated = 3.
                Dim previousGuid As Guid = Guid.Empty
                Dim totalUpdated As Integer = 0
                Using dbCommand As New SqlCommand("UPDATE [dbo].[Media] SET [Guid]=@guid, LastModifiedDateUtc=GETUTCDATE() WHERE MediaId=@mediaId", dbConnection)
                    ' The parameters are created once with placeholder values, which are replaced
                    ' for each row before it is executed.
                    dbCommand.Parameters.Add("@guid", SqlDbType.UniqueIdentifier).Value = Guid.Empty
                    dbCommand.Parameters.Add("@mediaId", SqlDbType.Int).Value = 0
                    For Each mediaItem In mediaItemsGuidsList
                        If mediaItem.Guid = previousGuid Then
                            dbCommand.Parameters("@guid").Value = Guid.NewGuid
                            dbCommand.Parameters("@mediaId").Value = mediaItem.MediaId
                            Try
                                ' No transaction wraps this loop, so if a later row fails, the
                                ' rows already updated keep their new GUIDs.
                                Dim rowsUpdated As Integer = Await dbCommand.ExecuteNonQueryRetryAsync(5, 250)
                                If rowsUpdated > 0 Then
                                    totalUpdated += rowsUpdated
                                End If
                            Catch ex As Exception
                                Dim reportErrorMessage As String = ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMediaTableInDatabaseWithUpdatedGuidInformationForMediaidText, mediaItem.MediaId), ex, silentMode, False)
                                ExitMethod("Failed To read")
                                Return New BooleanResult(reportErrorMessage, ex)
                            End Try
                        Else
                            previousGuid = mediaItem.Guid
                        End If
                    Next
                End Using
                If silentMode = False Then
                    ' The message reports totalUpdated, which counts only the rows the database
                    ' confirmed as changed.
                    HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.MediaItemsHaveHadTheirGuidInfoUpdatedSuccessfullyText, totalUpdated), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                End If
                ExitMethod("Success")
                Return New BooleanResult(True)
            End Using
        Catch ex As Exception
            ' Failures in opening the connection, and anything else not caught inside, end up here
            ' and are reported using the silent-mode choice.
            Dim reportErrorMessage As String = ReportError(My.Resources.DatabaseResources.GettingDatabaseConnectionToCheckGuidsInTablesText, ex, silentMode, False)
            ExitMethod("failed")
            Return New BooleanResult(reportErrorMessage, ex)
        End Try
    End Function

#End Region

End Class
