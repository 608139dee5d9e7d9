' Deletes contacts from the directory database, either by tombstoning them or by removing them
' permanently. DeleteContactAsync checks the reference, then uses
' DirectorySettings.StoreReplicationInformation to choose between TombstoneContactAsync and
' DeleteContactPermanentlyAsync, and returns that call's BooleanResult. TombstoneContactAsync
' keeps the row but renames it, clears its login and email details and sets a fixed status. It
' then logs an event and raises ContactDeleted. It catches its own exceptions and returns them
' inside the BooleanResult.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Fields"

#End Region

#Region "Constructors"

#End Region

#Region "Public Subs"

    ' The As Boolean is the Silent Mode - i.e don't log an event. This is more important now veyev few events are logged
    <Obsolete("Use the DeleteContactAsync override that returns a BooleanResult", True)>
    Public Async Function DeleteContactAsync(reference As Integer, silentMode As Boolean) As Task(Of Boolean)
        ' The Obsolete attribute is marked as an error, so no call to this overload compiles, and
        ' its body only returns False.
        Await Task.CompletedTask
        Return False
    End Function

    Public Async Function DeleteContactAsync(reference As Integer) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Database, String.Format("Reference = {0}", reference), "DeleteContactAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2776)
        ' A reference of zero or below, for example 0, returns a failure message without opening a
        ' database connection.
        If reference <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Reference not set", "DeleteContactAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2779)
            Return New BooleanResult() With {
                .FailMessage = My.Resources.DirectoryStringResources.ContactReferenceMissingErrorText
            }
        End If

        Dim _Result As BooleanResult
        ' A tombstone updates the row instead of deleting it, so the contact record remains in the
        ' table.
        If DirectorySettings.StoreReplicationInformation Then
            ' Mark as Deleted
            _Result = Await TombstoneContactAsync(reference, New TombstoneParams)
        Else
            ' Remove the Contact Entirely
            _Result = Await DeleteContactPermanentlyAsync(reference)
        End If

        ___BRDebug.ExitMethod2(DebugMode.Database, "", "DeleteContactAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2791)
        Return _Result
    End Function

    Public Async Function TombstoneContactAsync(reference As Integer, params As TombstoneParams) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Database, "", "TombstoneContactAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2803)
        ' A null params is replaced so that the reads of NewGuid and LastModifiedDateUtc below
        ' cannot fail on Nothing.
        If params Is Nothing Then
            params = New TombstoneParams
        End If

        Try
            Using dbConn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)
                Using cmd As New SqlClient.SqlCommand("UPDATE [Contacts] SET [Name]=[Name]+' (Deleted '+ convert(varchar, getdate(), 126)+')', Status=@ItemStatus, [LoginName]=NULL, Password=NULL, [Email1]=NULL, [Email2]=NULL, [Email3]=NULL,BRUserID=NULL, SecurityGroup=1, LastModified=@LastModifiedUtc" & If(params.NewGuid <> Guid.Empty, ", GUID=@NewGuid", "") & " WHERE Reference=@Reference", dbConn)
                    cmd.Parameters.Add("@Reference", SqlDbType.Int).Value = reference
                    cmd.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = 32768
                    If params.NewGuid <> Guid.Empty Then cmd.Parameters.Add("@NewGuid", SqlDbType.UniqueIdentifier).Value = params.NewGuid

                    ' The two-argument If falls back to the current UTC time when
                    ' LastModifiedDateUtc is Nothing.
                    cmd.Parameters.AddWithValue("@LastModifiedUtc", If(params.LastModifiedDateUtc, DateTime.UtcNow))

                    ' Zero affected rows means no contact matched the reference, so the method
                    ' returns false with no event and no message.
                    If ExecuteNonQueryRetry(cmd, 5, 10) = 0 Then
                        ___BRDebug.Append("failed to mark Contact as deleted " & reference, DebugMode.Database, DebugIndent.None)
                        Return BooleanResult.FalseResult
                    Else
                        ' On success the event records the current user's reference when a user is
                        ' set. ContactDeleted is then raised with the deleted reference.
                        Dim eventItem = New EventItem() With {.EventId = 8,
                    .ApplicationAreaId = 201,
                    .Status = DirectoryEventStatusEnum.Success}
                        If _CurrentUser IsNot Nothing Then eventItem.ContactReference = _CurrentUser.Reference
                        Await AddEventAsync(eventItem)

                        RaiseEvent ContactDeleted(Me, New DirectoryEventArgs(Nothing, reference))

                    End If
                    Return BooleanResult.TrueResult
                End Using
            End Using
        Catch ex As Exception
            ' The reported message is used twice: in the failed event's Notes and as the returned
            ' FailMessage, which also carries the exception.
            Dim _Message As String = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.MarkingContactDeletedErrorText, ex, True, False)
            Dim _Event As New EventItem() With {.EventId = 8,
                .ApplicationAreaId = 201,
                .Status = DirectoryEventStatusEnum.Failed,
                .Notes = _Message}
            If _CurrentUser IsNot Nothing Then _Event.ContactReference = _CurrentUser.Reference
            AddEventAsync(_Event)

            Return New BooleanResult(ex) With {.FailMessage = _Message}
        Finally
            ' The Finally block writes the exit trace on every path, including both early returns
            ' inside the Try.
            ___BRDebug.ExitMethod2(DebugMode.Database, "", "TombstoneContactAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2868)
        End Try

    End Function

#End Region

#Region "Public Properties"

#End Region

#Region "Private Subs"

#End Region

#Region "Private Functions"

#End Region

End Class
