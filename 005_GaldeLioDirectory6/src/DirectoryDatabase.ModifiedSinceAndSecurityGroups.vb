' Reads change-tracking rows for directory contacts and saves the full set of security groups,
' both against the database named by DatabaseName. The read builds a SELECT for the element type,
' can narrow it by a UTC lower bound, and maps each row into a result object. The write treats the
' supplied list as the complete desired state. It reads the stored groups, deletes those whose
' Guid is absent from the list, then writes each supplied group inside one TransactionScope. Both
' methods report failures inside their result objects rather than throwing.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Transactions

Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns a list of elements (category, group or contact) and the date/time they were last changed since the provided
    ''' modified date/time and in the list of type elements provided
    ''' </summary>
    Public Async Function ReadElementsModifiedSinceAsync(elementType As DirectoryElementTypeEnum, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult)))
        Try
            Using Connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Dim SelectCmdText As String = ""

                ' Only the Contact case sets query text here; for any other element type the text
                ' stays empty before the date filter is appended.
                Select Case elementType
                    Case DirectoryElementTypeEnum.Contact
                        SelectCmdText = "SELECT Reference as Reference,LastModified as LastModifiedDateUtc,Guid,Status as ItemStatus,IsDefault=0 FROM Contacts WHERE Reference<>0"
                End Select

                ' The comparison is >=, so a row stamped exactly at modifiedSinceUtc is returned.
                ' When no date is given, every contact row with a non-zero Reference is returned.
                If modifiedSinceUtc IsNot Nothing Then SelectCmdText &= " AND LastModified>=@LastModifiedUtc"

                Using Command As New SqlCommand(SelectCmdText, Connection)
                    If modifiedSinceUtc IsNot Nothing Then Command.Parameters.AddWithValue("@LastModifiedUtc", modifiedSinceUtc.Value)

                    Dim LastModifiedElements As New List(Of DirectoryElementModifiedSinceResult)

                    Using Reader As SqlDataReader = Await Command.ExecuteReaderRetryAsync(5, 250)
                        While Await Reader.ReadAsync()
                            ' Each column falls back to a default when SafeItem cannot supply it.
                            ' For example, a missing Guid becomes Guid.Empty and a missing status
                            ' becomes Normal.
                            LastModifiedElements.Add(New DirectoryElementModifiedSinceResult With {
                                                         .ElementReference = Reader.SafeItem(Of Integer)("Reference", 0),
                                                         .Guid = Reader.SafeItem(Of Guid)("guid", Guid.Empty),
                                                         .ItemStatus = Reader.SafeItem(Of DirectoryItemStatusFlags)("ItemStatus", DirectoryItemStatusFlags.Normal),
                                                         .LastModifiedUtc = DateTime.SpecifyKind(Reader.SafeItem(Of Date)("LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc)
                                                     })
                        End While
                    End Using

                    ' An empty list is still a successful result, meaning nothing changed since
                    ' the given time.
                    Return New ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))(LastModifiedElements)
                End Using
            End Using

        Catch ex As Exception
            ' Formats the element type into the error text, reports it, and returns it inside the
            ' result instead of rethrowing.
            Dim ErrorMessage As String = ___BRDebug.ReportError(String.Format(My.Resources.DirectoryStringResources.ReadingLastModifiedErrorText, elementType), ex, True, False)
            Return New ObjectResult(Of List(Of DirectoryElementModifiedSinceResult))(ErrorMessage, ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes or updates the provided securit groups in the security groups and security group permissions tables
    ''' </summary>
    Public Async Function WriteSecurityGroupsAsync(groups As List(Of SecurityGroup)) As Task(Of BooleanResult)
        ' An empty list is refused before any database work. Otherwise every stored group would
        ' count as deleted.
        If Not HasItems(groups) Then
            Return New BooleanResult(False)
        End If

        Try
            ' The current groups are read before the transaction scope opens. Deletions are worked
            ' out from this snapshot.
            Dim CurrentGroups As List(Of [SecurityGroup]) = Await ReadSecurityGroupsAsync(True)

            Using Scope As TransactionScope = CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                Using Connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                    'Do we have groups to properly check for deletions
                    If HasItems(CurrentGroups) Then
                        'Are there any groups to delete
                        Dim GroupsToDelete As List(Of SecurityGroup) = (From G In CurrentGroups
                                                                        Where Not groups.Any(Function(X) X.Guid = G.Guid)).ToList

                        ' Groups are matched on Guid. For example, with A, B and C stored and A, C
                        ' and D supplied, only B is deleted, and A, C and D are then written.
                        If GroupsToDelete.Any Then
                            Using DeleteCmd As New SqlCommand("DELETE FROM [SecurityGroups] WHERE Reference=@Reference", Connection)
                                DeleteCmd.Parameters.Add("@Reference", SqlDbType.Int)

                                Using DeleteSecurityGroupPermissionsCmd As New SqlCommand("DELETE FROM [SecurityGroupPermissions] WHERE SecurityGroupReference=@Reference", Connection)
                                    DeleteSecurityGroupPermissionsCmd.Parameters.Add("@Reference", SqlDbType.Int)
                                    For Each SecurityGroup In GroupsToDelete
                                        ' One command object is reused for every deletion, and
                                        ' only its parameter value changes on each pass.
                                        DeleteCmd.Parameters("@Reference").Value = SecurityGroup.Reference

                                        ' Permissions are removed only when a group row was
                                        ' actually deleted. A group that had already disappeared
                                        ' leaves its permission rows untouched.
                                        If Await DeleteCmd.ExecuteNonQueryAsync() <> 0 Then
                                            'Delete the associated permissions
                                            DeleteSecurityGroupPermissionsCmd.Parameters("@Reference").Value = SecurityGroup.Reference
                                            Await DeleteSecurityGroupPermissionsCmd.ExecuteNonQueryAsync()
                                        End If
                                    Next
                                End Using
                            End Using
                        End If
                    End If

                    ' The Guid is assigned on the caller's own object, so the caller sees the
                    ' generated value after the call.
                    For Each Group In groups
                        'Do we have a guid?
                        If Group.Guid = Nothing Then
                            'Let's generate one to ensure that we have a GUID
                            Group.Guid = GetGuidForString(Group.Description)
                        End If

                        'Now write to the database
                        Await WriteSecurityGroupToConnectionAsync(Connection, Group)
                    Next
                End Using

                'We've finished with the groups and permissions
                WriteSecurityGroupsLastModifiedDate(Date.UtcNow)

                ' This line is reached only when all deletes, writes and the timestamp update
                ' succeeded. If the scope is disposed without it, the transaction is rolled back.
                Scope.Complete()
            End Using

            'Raise the event to anyone who's interested
            RaiseEvent SecurityGroupsChanged(Me, EventArgs.Empty)

            ' SecurityGroupsChanged has already been raised by this point, and only on this
            ' success path.
            Return New BooleanResult(True)

        Catch ex As Exception
            Dim ErrorMessage As String = ___BRDebug.ReportError(My.Resources.DirectoryStringResources.WritingSecurityGroupsToTheDatabaseErrorText, ex, True, False)
            ' On failure the event is not raised, and the reported message travels back as
            ' FailMessage.
            Return New BooleanResult(ex) With {.FailMessage = ErrorMessage}

        Finally
        End Try
    End Function

End Class
