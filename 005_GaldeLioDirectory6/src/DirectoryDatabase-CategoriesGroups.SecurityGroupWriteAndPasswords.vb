Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports BCrypt.Net
Imports GaldeLio.Common6.ErrorReporting
Imports GaldeLio.Common6.General
Imports GaldeLio.Localisation

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    Public Event SecurityGroupsChanged As SecurityGroupsChangedEventHandler

    Public Async Function WriteSecurityGroupAsync(group As SecurityGroup, silentMode As Boolean) As Task(Of SecurityGroup)
#If TRACE Then
        ___BRDebug.EnterMethod2(DebugMode.Detail, $"{group?.Reference} - '{group?.Description}',{group?.Guid}")
#End If
        If group Is Nothing Then
#If TRACE Then
            ___BRDebug.ExitMethod2(DebugMode.Detail, "No group supplied")
#End If
            Return Nothing
        End If
        If group.Reference < 0 Then
#If TRACE Then
            ___BRDebug.ExitMethod2(DebugMode.Detail, "Invalid Group Reference")
#End If
            Return Nothing
        End If

        'If no guid then create one based on the group description
        If group.Guid = Guid.Empty Then group.Guid = GetGuidForString(group.Description)

        'Create a result object from the passed object and the reference
        Dim writeResult As New SecurityGroup
        writeResult.Description = group.Description
        writeResult.Reference = group.Reference
        writeResult.Guid = group.Guid
        writeResult.ParentReference = 0
        writeResult.SortKey = group.SortKey

        Try
            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                If Await WriteSecurityGroupToConnectionAsync(connection, group) Then
                    'Update the 'last updated' date/time
                    WriteSecurityGroupsLastModifiedDate(Date.UtcNow)

                    'Raise the event so that subscribed clients will be notified
                    RaiseEvent SecurityGroupsChanged(Me, EventArgs.Empty)
                    'Return the amended group for the caller
                    Return writeResult
                End If
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DirectoryStringResources.WritingSecurityGroupToDatabaseErrorText, ex, silentMode, False)
            Return Nothing
        Finally
#If TRACE Then
            ___BRDebug.ExitMethod2(DebugMode.Detail)
#End If
        End Try
        Return Nothing
    End Function


    'CHANGE PASSWORD
    ''' <summary>
    ''' Uses bypassCanChange password = False
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <param name="newPassword"></param>
    ''' <returns></returns>
    Public Async Function ChangeUserPasswordAsync(reference As Integer, newPassword As String) As Task(Of Boolean)
        Return Await ChangeUserPasswordAsync(reference, newPassword, False, False)
    End Function

    Public Async Function ChangeUserPasswordAsync(reference As Integer, newPassword As String, bypassCanChangePasswordCheck As Boolean, reenableAccount As Boolean) As Task(Of Boolean)

#If TRACE Then
        ___BRDebug.EnterMethod2(DebugMode.Detail)
#End If
        'Get the user for this reference
        Dim user As Contact = Await ReadContactAsync(reference, True)
        If user Is Nothing Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.UserCannotBeFoundErrorText)
        End If
        If user.IsSystemAccount Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.CannotChangePasswordSystemAccountErrorText)
        End If
        If Not bypassCanChangePasswordCheck Then
            If Not user.LoginCanChangePassword Then
                Throw New DirectoryException(My.Resources.DirectoryStringResources.CannotChangePasswordIsLockedErrorText)
            End If
        End If
        Dim passwordSuccessfullyReset As Boolean = False
        Dim loginUpdated As Boolean = False

        Try
            'Pre-compute the password hashes
            Dim plainPasswordHash As String = DirectoryShared.CreateMd5Hash(newPassword)
            Dim brPasswordHash As String = DirectoryShared.CreateBrPassword(newPassword)
            Using connection As Data.SqlClient.SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)
                Using update As New SqlCommand("UPDATE [Contacts] SET [Password] = @NewPasswordMd5, [BrPassword]=@BrPassword, [LastPasswordSetDate] = GETUTCDATE(), [LastModified]=GETUTCDATE() WHERE [Reference] = @Reference", connection)
                    update.Parameters.AddWithValue("@NewPasswordMd5", plainPasswordHash)
                    update.Parameters.AddWithValue("@BrPassword", brPasswordHash)
                    update.Parameters.AddWithValue("@Reference", user.Reference)
                    Dim result As Integer = Await update.ExecuteNonQueryAsync()
                    If result = 1 Then
                        passwordSuccessfullyReset = True

                        If user.LoginMustChangePassword Then
                            user.LoginMustChangePassword = False
                            loginUpdated = True
                        End If
                        'Then if we need to reactivate the account do so
                        If reenableAccount Then
                            If user.LoginDisabled OrElse user.AccessEndUtc.HasValue Then
                                user.LoginDisabled = False
                                user.AccessEndUtc = Nothing
                                loginUpdated = True
                            End If
                        End If
                        'In either of these cases update the login record
                        If loginUpdated Then
                            Using loginUpdate As New SqlCommand("UPDATE [Contacts] SET [LoginFlags] = @LoginFlags, [AccessEndDate]=@AccessEndDate WHERE [Reference] = @Reference", connection)
                                loginUpdate.Parameters.AddWithValue("@Reference", user.Reference)
                                loginUpdate.Parameters.AddWithValue("@AccessEndDate", If(user.AccessEndUtc.HasValue, user.AccessEndUtc, DBNull.Value))
                                loginUpdate.Parameters.AddWithValue("@LoginFlags", user.Flags)
                                Await loginUpdate.ExecuteNonQueryAsync()
                            End Using
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            passwordSuccessfullyReset = False
            ___BRDebug.ReportError(My.Resources.DirectoryStringResources.ChangingPasswordErrorText, ex, True, False)
        End Try

        Dim eventItem As New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserPasswordChanged) With {
            .IsSystemEvent = False,
            .ContactReference = user.Reference,
            .Notes = $"{_ProductInfo.ProductName}"
        }
        If passwordSuccessfullyReset Then
            eventItem.Status = DirectoryEventStatusEnum.Success
            MetricsWatcher.TrackEvent("UserPasswordChanged")
        Else
            eventItem.Status = DirectoryEventStatusEnum.Failed
        End If
        Await AddEventAsync(eventItem)

#If TRACE Then
        ___BRDebug.ExitMethod2(DebugMode.Detail)
#End If
        Return passwordSuccessfullyReset
    End Function

End Class
