' Permanently removes a contact and its dependent rows inside one SQL transaction, and restores a
' soft-deleted contact by clearing its deleted state and writing it back. Once the database work
' has been attempted, both methods record an audit EventItem whether it succeeded or failed: event
' 8 for deletion, 13 for restore, both in area 201. The event is credited to the current user when
' one is set. A metric is tracked only on success, and deletion also raises ContactDeleted then.
' Errors go through ReportError and come back as a failed BooleanResult instead of being thrown.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    Private Async Function DeleteContactPermanentlyAsync(reference As Integer) As Task(Of BooleanResult)
        Const DebugThis As DebugMode = DebugMode.Functions
        EnterMethod2(DebugThis, $"Reference = {reference}")

        ' A non-positive reference returns before any database work, so no audit event is written
        ' for it.
        If reference <= 0 Then
            ExitMethod2(DebugThis, "Reference Not set")
            Return New BooleanResult() With {.FailMessage = My.Resources.DirectoryStringResources.ContactReferenceMissingErrorText}
        End If
        Dim result As BooleanResult
        Dim contact As Contact = Nothing
        Dim sqlTransaction As SqlTransaction = Nothing
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName,
                                                                                      True)
                ' The contact is read before its row is deleted. Its GUID selects the security
                ' tokens below, and its description still feeds the audit note after the row is
                ' gone.
                contact = Await ReadContactAsync(reference, True)
                ' Every command below is enlisted in this transaction, so all five deletes either
                ' commit together or are rolled back together.
                sqlTransaction = connection.BeginTransaction

                Using command As New SqlCommand
                    command.Connection = connection
                    command.Transaction = sqlTransaction
                    ' This single parameter serves the first four statements; only CommandText
                    ' changes between them.
                    command.Parameters.AddWithValue("@Reference", reference)

                    ' Remove the contact
                    command.CommandText = "DELETE FROM [Contacts] WHERE [Reference] = @Reference"
                    Await command.ExecuteNonQueryAsync()

                    ' Remove relevant ContactPermissions
                    command.CommandText = "DELETE FROM [ContactPermissions] WHERE [ContactReference] = @Reference"
                    Await command.ExecuteNonQueryAsync()

                    ' Remove relevant preferences
                    command.CommandText = "DELETE FROM [Preferences] WHERE [ContactReference] = @Reference"
                    Await command.ExecuteNonQueryAsync()

                    ' Remove relevant permissions
                    command.CommandText = "DELETE FROM [Permissions] WHERE [ContactReference] = @Reference"
                    Await command.ExecuteNonQueryAsync()

                    ' Remove UserSecurityTokens
                    command.Parameters.AddWithValue("@UserGuid", contact.GUID.ToString)
                    command.CommandText = "DELETE FROM [UserSecurityTokens] WHERE [UserGuid] = @UserGuid"
                    Await command.ExecuteNonQueryAsync()

                    ' Commit is reached only when all five statements completed without throwing.
                    sqlTransaction.Commit()
                End Using
            End Using
            result = New BooleanResult(True)
        Catch ex As Exception
            Dim Message = ReportError(Nothing, My.Resources.DirectoryStringResources.DeletingContactErrorText, ex, True, False)
            result = New BooleanResult(Message, ex)
            Try
                ' sqlTransaction is still Nothing if opening the connection or reading the contact
                ' failed. The exception this raises is only logged by the inner Try.
                sqlTransaction.Rollback()
            Catch e2 As Exception
                Append($"Failed to rollback transaction : {e2.Message}", DebugThis, DebugIndent.None)
            End Try
        End Try

        ' The audit event is written on both success and failure, since the catch above does not
        ' return.
        Dim ThisEvent As New EventItem With {.EventId = 8, .ApplicationAreaId = 201}
        If _CurrentUser IsNot Nothing Then
            ThisEvent.ContactReference = _CurrentUser.Reference
        End If

        ' contact is Nothing when the read found nothing or threw, so the note falls back to the
        ' bare reference number.
        If contact Is Nothing Then
            ThisEvent.Notes = String.Format(My.Resources.DirectoryStringResources.ReferenceWithColonAndReferenceText, reference)

        Else
            ThisEvent.Notes = contact.ToString

            If String.IsNullOrWhiteSpace(contact.LoginName) = False Then
                With ThisEvent
                    .Notes &= String.Format(My.Resources.DirectoryStringResources.LoginColonWithLoginNameText, contact.LoginName)
                End With
            End If
        End If

        ThisEvent.Status = If(result.IsSuccess, DirectoryEventStatusEnum.Success, DirectoryEventStatusEnum.Failed)

        Await AddEventAsync(ThisEvent)

        If result.IsSuccess Then
            MetricsWatcher.TrackEvent("ContactDeleted")
            ' Subscribers are notified only after the commit and the audit event write.
            RaiseEvent ContactDeleted(Me, New DirectoryEventArgs(Nothing, reference))
        End If
        ExitMethod2(DebugThis, "")
        Return result

    End Function

    ''' <summary>
    ''' Restore a deleted contact
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <returns></returns>
    Public Async Function RestoreContactAsync(reference As Integer) As Task(Of BooleanResult)
        Const DebugThis As DebugMode = DebugMode.Functions
        EnterMethod2(DebugThis, "")

        ' A missing contact, or one that is not marked deleted, returns a failure without writing
        ' any audit event.
        Dim contact = Await ReadContactAsync(reference, True)

        If contact Is Nothing Then
            ExitMethod2(DebugThis, "No Reference")
            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DirectoryStringResources.ContactNotFoundInDatabaseErrorText, reference)}
        End If

        If contact.IsDeleted = False Then
            ExitMethod2(DebugThis, "Contact is not deleted")
            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DirectoryStringResources.ContactIsNotDeletedErrorText, contact.ToString)}
        End If

        ' UnDelete changes only the in-memory object. WriteContactAsync then persists it, and its
        ' Boolean result sets the event status.
        contact.UnDelete()

        Try
            Dim result = Await WriteContactAsync(contact, True)
            Dim EventAdded = New EventItem With
                    {.EventId = 13, .ApplicationAreaId = 201, .Notes = contact.ToString, .Status = If(result, DirectoryEventStatusEnum.Success, DirectoryEventStatusEnum.Failed)}

            If _CurrentUser IsNot Nothing Then
                EventAdded.ContactReference = _CurrentUser.Reference
            End If

            Await AddEventAsync(EventAdded)

            If result Then
                MetricsWatcher.TrackEvent("ContactRestored")
            End If

            Return New BooleanResult(result)
        Catch ex As Exception
            Dim ErrorText = ReportError(Nothing, String.Format(My.Resources.DirectoryStringResources.RestoringContactWithContactInfoErrorText, contact.ToString), ex, True, False)
            Dim EventAdded = New EventItem With
                    {.EventId = 13, .ApplicationAreaId = 201, .Notes = ErrorText, .Status = DirectoryEventStatusEnum.Failed}

            If _CurrentUser IsNot Nothing Then
                EventAdded.ContactReference = _CurrentUser.Reference
            End If

            ' This call is not awaited, so the failure result is returned without waiting for the
            ' event write to finish.
            AddEventAsync(EventAdded)

            Return New BooleanResult(ErrorText, ex)
        Finally
            ' The Finally logs the exit on every path after the two guard returns, including the
            ' one through the catch.
            ExitMethod2(DebugThis, "")
        End Try

    End Function

End Class
