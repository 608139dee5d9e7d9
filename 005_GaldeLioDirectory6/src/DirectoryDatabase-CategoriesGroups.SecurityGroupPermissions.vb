Imports GaldeLio.Common6
Imports System.ComponentModel
Imports System.Data.SqlClient


Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged


#Region "Write Security Group to existing connection"

    ''' <summary>
    ''' Writes the specified <see cref="SecurityGroup"/> to an existing database connection
    ''' </summary>
    ''' <param name="conn">The database connection</param>
    ''' <param name="group">The Security Group to write to the database</param>
    ''' <returns>True on success, an exception is raised on failure and the return value is NOT set (for asynchronous method calls use the task exception to detect this)</returns>
    Private Async Function WriteSecurityGroupToConnectionAsync(conn As SqlConnection, group As SecurityGroup) As Task(Of Boolean)

        'If the group is Nothing
        If group Is Nothing Then Throw New DirectoryException(My.Resources.Directory6UIStringResources.SecurityGroupCannotBeNullText)

        'If the Guid is not set, then create one by hashing the Security Group description.
        If group.Guid = Guid.Empty Then group.Guid = ModGeneral.GetGuidForString(group.Description)

        'If the reference is 0 (i.e. it has not been set) then get the next reference in the series
        If group.Reference = 0 Then
            ' MAX over an empty table returns NULL, which comes back as DBNull and fails
            ' IsNumeric. For example, a highest reference of 41 gives 42.
            Using cmdLastRef As New SqlCommand("Select MAX([Reference]) + 1 FROM [SecurityGroups]", conn)
                Dim nextRef As Object = Await cmdLastRef.ExecuteScalarAsync
                If IsNumeric(nextRef) Then
                    group.Reference = CInt(nextRef)
                Else
                    ' An empty table starts references at 1, so 0 keeps meaning "not set".
                    group.Reference = 1
                End If
            End Using
        End If

        'Insert or Update the Security Group
        Using cmdUpsert As New SqlCommand("IF EXISTS (SELECT 1 FROM [SecurityGroups] WHERE [Reference] = @Reference) UPDATE [SecurityGroups] SET [Guid]=@Guid, [ParentReference]=@ParentReference, [SortKey]=@SortKey, [Description]=@Description WHERE [Reference]=@Reference ELSE INSERT INTO [SecurityGroups] ([Reference],[Guid],[ParentReference],[SortKey],[Description]) VALUES (@Reference, @Guid, @ParentReference, @SortKey, @Description)", conn)

            cmdUpsert.Parameters.AddWithValue("@Reference", group.Reference)
            ' The Guid is typed explicitly as UniqueIdentifier, while the other parameters take
            ' their SQL type from the .NET value through AddWithValue.
            cmdUpsert.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = group.Guid
            cmdUpsert.Parameters.AddWithValue("@ParentReference", group.ParentReference)
            cmdUpsert.Parameters.AddWithValue("@SortKey", group.SortKey)
            cmdUpsert.Parameters.AddWithValue("@Description", group.Description)

            Dim N As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmdUpsert, 5, 250)
            ' The IF/UPDATE/ELSE INSERT batch touches one row either way, so False means no row
            ' was written.
            Return N > 0

        End Using

    End Function

#End Region

#Region "Read Security Group Permissions"

    ''' <summary>
    ''' Returns the <see cref="PermissionsList"/> assigned to a Security Group
    ''' </summary>
    ''' <param name="securityGroupReference">The reference for the Security Group</param>
    ''' <param name="silentMode">If true, then error messages will be suppressed</param>
    ''' <returns>The <see cref="PermissionsList"/> assigned to a Security Group</returns>
    Public Async Function ReadSecurityGroupPermissionsAsync(securityGroupReference As Integer, silentMode As Boolean) As Task(Of PermissionsList)

        ___BRDebug.EnterMethod2(DebugMode.Database, "", "ReadSecurityGroupPermissionsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 878)

        Dim thePermissions As New PermissionsList

#Region "Get Permissions for Security Group"

        Try

            Using conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode),
                cmdGetPerms As New SqlCommand("SELECT SecurityGroupPermissions.* FROM [SecurityGroupPermissions] WHERE SecurityGroupPermissions.SecurityGroupReference = @SecGroup ORDER BY ApplicationAreaId,PermissionId", conn)

                cmdGetPerms.Parameters.AddWithValue("@SecGroup", securityGroupReference)

                Dim dr As SqlDataReader = Await cmdGetPerms.ExecuteReaderAsync()

                Using dr
                    While Await dr.ReadAsync
                        ' Every column read here must be non-NULL, because CInt and CStr throw on
                        ' DBNull. Rows arrive ordered by area and then permission id.
                        thePermissions.Items.Add(New Permission(CInt(dr("SecurityGroupReference")), CInt(dr("ApplicationAreaId")), CInt(dr("PermissionId")), CStr(dr("Data")), True))
                    End While
                End Using

            End Using

        Catch ex As Exception
            ___BRDebug.Append(String.Format(My.Resources.DirectoryStringResources.FailedToReadSecurityGroupPermissionsErrorText, ex.Message), DebugMode.Database, DebugIndent.None)
            ' The exception is rethrown after logging so callers still see it, and the Finally
            ' logs the exit on both paths.
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", "ReadSecurityGroupPermissionsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 907)
        End Try

#End Region

        ' A group with no rows gives an empty list, not Nothing.
        Return thePermissions

    End Function

#End Region

#Region "Create/Modify Security Group Permissions"

    ''' <summary>
    ''' Creates/updates the <see cref="PermissionsList"/> assigned to a Security Group
    ''' </summary>
    ''' <param name="securityGroupReference">The reference for the Security Group</param>
    ''' <param name="thePermissions">The <see cref="PermissionsList"/> assigned to a Security Group</param>
    ''' <param name="silentMode">If true, then error messages will be suppressed</param>
    Public Async Function WriteSecurityGroupPermissionsAsync(securityGroupReference As Integer, thePermissions As PermissionsList, silentMode As Boolean) As Task

        ___BRDebug.EnterMethod2(DebugMode.Database, "", "WriteSecurityGroupPermissionsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 922)

        Try

            ' These checks sit inside the Try, so invalid arguments are also written to the debug
            ' trace. References start at 1, so zero or below is never a stored group.
            If securityGroupReference <= 0 Then Throw New ArgumentException(My.Resources.DirectoryStringResources.SecurityGroupReferenceMustBeGreaterThanZeroErrorText)
            If thePermissions Is Nothing Then Throw New ArgumentException(My.Resources.DirectoryStringResources.PermissionsMustBeNonNullErrorText)

            ' This snapshot is read before the transaction opens and on its own connection, and
            ' the delete pass compares against it.
            Dim oldPermissions As PermissionsList = Await ReadSecurityGroupPermissionsAsync(securityGroupReference, silentMode)

            Try

                ' The deletes and upserts below commit together only if Complete is reached. Any
                ' exception disposes the scope without it and rolls everything back.
                Using trn = Common6.DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)

                    Using conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                        'If any old permissions are not in the new permissions list, delete the old ones
                        'Any old permissions which are in the new list will be updated with the new permission data.

                        If oldPermissions IsNot Nothing Then

                            For Each P As Permission In oldPermissions.Items

                                ' The lambda below captures this local copy.
                                Dim tP As Permission = P

                                ' Permissions match on area id and permission id only, and Data is
                                ' ignored here because matching rows are updated below. For
                                ' example, old (1,2),(1,3) and new (1,3) deletes only (1,2).
                                If Not thePermissions.Items.Any(Function(t) t.AppAreaId = tP.AppAreaId AndAlso t.PermissionId = tP.PermissionId) Then

                                    Dim Sql As String = "DELETE FROM SecurityGroupPermissions WHERE SecurityGroupReference = @SecurityGroupReference AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId"

                                    Using cmdDelete As New SqlCommand(Sql, conn)
                                        cmdDelete.Parameters.AddWithValue("@SecurityGroupReference", securityGroupReference)
                                        cmdDelete.Parameters.AddWithValue("@ApplicationAreaId", tP.AppAreaId)
                                        cmdDelete.Parameters.AddWithValue("@PermissionId", tP.PermissionId)

                                        Await cmdDelete.ExecuteNonQueryAsync()

                                    End Using

                                End If

                            Next

                        End If

                        ' An empty new list leaves the group with no permissions once the delete
                        ' pass has run.
                        For Each P As Permission In thePermissions.Items


                            Dim SQL As String = "IF EXISTS(SELECT PermissionId FROM SecurityGroupPermissions 
                    WHERE SecurityGroupReference = @GroupRef AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId) 
                    UPDATE SecurityGroupPermissions SET Data = @Data WHERE SecurityGroupReference = @GroupRef AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId 
                    ELSE 
                    INSERT INTO SecurityGroupPermissions (SecurityGroupReference,ApplicationAreaId, PermissionId, Data) VALUES (@GroupRef,@ApplicationAreaId, @PermissionId, @Data)"

                            Using cmd As New SqlCommand(SQL, conn)
                                With cmd.Parameters
                                    .AddWithValue("@ApplicationAreaId", P.AppAreaId)
                                    .AddWithValue("@PermissionId", P.PermissionId)
                                    ' Every row is written under securityGroupReference, whatever
                                    ' group reference the Permission itself carries.
                                    .AddWithValue("@GroupRef", securityGroupReference)
                                    .AddWithValue("@Data", P.Data)
                                End With

                                Await cmd.ExecuteNonQueryAsync()

                            End Using

                        Next

                    End Using

                    ' This must stay the last step inside the scope; without it, disposing the
                    ' scope discards every change.
                    trn.Complete()

                End Using

                'Record the modification date/time
                WriteSecurityGroupsLastModifiedDate(Date.UtcNow)

            Catch ex As Exception
                ___BRDebug.Append(String.Format(My.Resources.DirectoryStringResources.FailedToCreateDatabaseTransactionWriteSecurityGroupPermissionsErrorText, ex.Message), DebugMode.Database, DebugIndent.None)
                Throw
            End Try

        Catch ex As Exception
            ___BRDebug.Append(String.Format(My.Resources.DirectoryStringResources.FailedToWriteSecurityGroupPermissionsErrorText, ex.Message), DebugMode.Database, DebugIndent.None)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", "WriteSecurityGroupPermissionsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-CategoriesGroups.vb", 1005)
        End Try

    End Function

#End Region


End Class
