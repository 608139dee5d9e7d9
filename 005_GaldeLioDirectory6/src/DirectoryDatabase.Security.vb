' Reads and maintains security-related directory data: it filters security groups by name, records
' an event when an application closes, and registers application areas and their permission
' definitions in SQL tables. The registration and query methods each open their own connection
' from SqlConnectionSettings, using DatabaseName and the caller's silentMode. They run
' parameterized commands through the DatabaseMethods retry helpers, always passing 5 and 250. The
' debug-traced methods pair EnterMethod2 with ExitMethod2, mostly in a Finally block, and log then
' rethrow any failure inside their Try.
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.DirectoryServices.AccountManagement

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Return a list of SecurityGroup matching the name given
    ''' </summary>
    ''' <param name="groupName">SecurityGroup name to search for</param>
    ''' <returns></returns>
    Public Async Function ReadSecurityGroupsByNameAsync(
        groupName As String,
        partialMatch As Boolean) As Task(Of List(Of SecurityGroup))

        Dim match As String = groupName
        ' All groups are loaded and filtered in memory, so the cost of a lookup does not depend on
        ' how selective the name is.
        Dim existingGroups = Await ReadSecurityGroupsAsync(False)
        If existingGroups IsNot Nothing AndAlso existingGroups.Any Then
            If partialMatch Then
                ' Both sides are lowercased, so the test ignores case; for example "adm" matches
                ' "Admins" and "SysAdmin".
                Return existingGroups.Where(Function(g) g.Name.ToLower.Contains(match.ToLower)).ToList
            Else
                ' This is an exact match that ignores case, so "ADMINS" matches "Admins" but
                ' "Admin" does not.
                Return existingGroups.Where(Function(g) g.Name.ToLower = match.ToLower).ToList
            End If

        End If
        ' Callers get Nothing when no groups exist at all, but an empty list when groups exist and
        ' none match.
        Return Nothing

    End Function

    ''' <summary>
    ''' Log application area closed.
    ''' </summary>
    ''' <param name="appName"></param>
    ''' <param name="appPath"></param>
    ''' <returns></returns>
    Public Async Function LogApplicationClosedAsync(appName As String, appPath As String, applicationVersion As Version) As Task

        ___BRDebug.EnterMethod2(DebugMode.Default, "")

        ' Bad input ends the method quietly with no event and no exception, unlike the
        ' registration methods, which throw.
        If String.IsNullOrWhiteSpace(appName) OrElse String.IsNullOrWhiteSpace(appPath) OrElse applicationVersion Is Nothing Then

            ___BRDebug.ExitMethod2(DebugMode.Default, "parameters invalid")
            Return

        End If
        ' Log Event
        Dim e As New EventItem With {.ApplicationAreaId = 201,
                                     .EventId = 11,
                                     .Notes = String.Format(My.Resources.DirectoryStringResources.AppLoadedEventText, appName, applicationVersion.ToString, appPath),
                                     .Status = DirectoryEventStatusEnum.Success,
                                     .IsSystemEvent = True}


        ' Without a signed-in user, the event is still stored, just with no contact reference.
        If _CurrentUser IsNot Nothing Then

            e.ContactReference = _CurrentUser.Reference

        End If

        ' The message placeholders are filled in this order: application name, version text, path.
        Await AddEventAsync(e)

        ___BRDebug.ExitMethod2(DebugMode.Default, "")

    End Function

    ''' <summary>
    ''' Retrieve version number of applicationArea according to the database.
    ''' </summary>
    ''' <param name="applicationAreaId"></param>
    ''' <returns>0 if applicationArea is not registered</returns>
    Public Async Function QueryRegisteredApplicationAreaVersionAsync(
        applicationAreaId As Integer,
        silentMode As Boolean) As Task(Of Single)

        ___BRDebug.EnterMethod2(DebugMode.Default, String.Format("applicationAreaId= {0}", applicationAreaId))

        Try
            ' This check sits inside the Try, so a non-positive id is traced by the Catch before
            ' the exception propagates.
            If applicationAreaId <= 0 Then
                Throw New DirectoryException(My.Resources.DirectoryStringResources.ApplicationAreaIdBoundsErrorText)
            End If

            ' Create and execute our command
            Using _conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                Const sql As String = "SELECT Version FROM [RegisteredApplicationAreas] WHERE applicationAreaId = @applicationAreaId"

                Using oCmd As New SqlClient.SqlCommand(sql, _conn)

                    oCmd.Parameters.AddWithValue("@applicationAreaId", applicationAreaId)

                    ' A missing row gives a Nothing scalar, and CType turns Nothing into 0, which
                    ' yields the documented 0 for an unregistered area.
                    Dim res = Await DatabaseMethods.ExecuteScalarRetryAsync(oCmd, 5, 250)
                    Return CType(res, Single)

                End Using
            End Using

        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack intact after the message
            ' is traced.
            ___BRDebug.Append(String.Format("Failed to query registered applicationArea version : {0}", ex.Message), DebugMode.Default, DebugIndent.None)
            ' App is broken
            Throw
        Finally
            ' Runs on success, on the id check failing and on database errors, so every path
            ' through the Try emits an exit trace.
            ___BRDebug.ExitMethod2(DebugMode.Default, "")
        End Try

    End Function

    ''' <summary>
    ''' Update or insert a set of application permissions
    ''' </summary>
    ''' <param name="permissions"></param>
    Public Async Function RegisterApplicationPermissionInfosAsync(
        permissions As List(Of ApplicationPermissionInfo),
        silentMode As Boolean) As Task

        ___BRDebug.EnterMethod2(DebugMode.Default, "")

        ' This check sits outside the Try, so this exception skips the Catch trace and the Finally
        ' exit trace.
        If permissions Is Nothing OrElse permissions.Count = 0 Then
            Throw New DirectoryException(My.Resources.DirectoryStringResources.PermissionsNullErrorText)
        End If

        Try
            ' Get a distinct list of permissions - avoids potential key violation attempts where 
            ' duplicate entries have been added to the list on the client code
            Dim distinctPermissions = permissions.Distinct.ToList

            ' A single connection serves every permission row instead of one connection per row.
            Using _conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' The upsert is keyed on the area and permission pair; for example, re-registering
                ' area 7, permission 3 updates its description and type rather than adding a row.
                Dim sql As String = "IF NOT EXISTS(SELECT PermissionId FROM [ApplicationPermissionInfo] WHERE applicationAreaId = @ApplicationAreaId And PermissionId = @PermissionId) "
                sql += "INSERT INTO [ApplicationPermissionInfo] (applicationAreaId, PermissionId, description,ValueType) VALUES (@ApplicationAreaId, @PermissionId, @Description, @ValueType) "
                sql += "ELSE "
                sql += "UPDATE [ApplicationPermissionInfo] SET [Description] = @Description,ValueType=@ValueType WHERE applicationAreaId = @ApplicationAreaId AND PermissionId = @PermissionId"

                Using oCmd As New SqlClient.SqlCommand(sql, _conn)

                    ' Add params once - shortens code by setting the parameters outside the loop.
                    Dim pApp As SqlParameter = oCmd.Parameters.Add("@ApplicationAreaId", SqlDbType.Int)
                    ' The parameters are created once and only their values change per row, so the
                    ' same command object is reused for every statement.
                    Dim pId As SqlParameter = oCmd.Parameters.Add("@PermissionId", SqlDbType.Int)
                    Dim pDesc As SqlParameter = oCmd.Parameters.Add("@Description", SqlDbType.NVarChar)
                    Dim pValueType As SqlParameter = oCmd.Parameters.Add("@ValueType", SqlDbType.NVarChar)

                    ' Each row runs as its own statement with no enclosing transaction, so an
                    ' error mid-loop leaves earlier rows already written.
                    For Each perm In distinctPermissions
                        pApp.Value = perm.AppAreaId
                        pId.Value = perm.PermissionId
                        pDesc.Value = perm.Description
                        ' A blank or whitespace-only ValueType, such as "  ", is stored as NULL
                        ' rather than as text.
                        pValueType.Value = If(Not String.IsNullOrWhiteSpace(perm.ValueType), perm.ValueType, DBNull.Value)
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(oCmd, 5, 250)

                    Next  ' For each perm

                End Using ' oCmd

            End Using

        Catch ex As Exception

            ___BRDebug.Append(String.Format("Failed to register application permission info : {0}", ex.Message), DebugMode.Default, DebugIndent.None)
            ' The failure is traced and rethrown, so callers still see the original exception.
            Throw

        Finally
            ___BRDebug.ExitMethod2(DebugMode.Default, "")
        End Try

    End Function

    ''' <summary>
    '''  Update Or insert an applicationArea registration record
    ''' </summary>
    ''' <param name="applicationAreaId"></param>
    ''' <param name="description"></param>
    ''' <param name="version"></param>
    ''' <returns></returns>
    Public Async Function RegisterApplicationAreaAsync(
        applicationAreaId As Integer,
        description As String,
        version As Single,
        silentMode As Boolean) As Task

        ___BRDebug.EnterMethod2(DebugMode.Default, "")

        Try


            ' Both argument checks run inside the Try, so their ArgumentExceptions are traced
            ' before being rethrown.
            If applicationAreaId <= 0 Then
                Throw New ArgumentException(My.Resources.DirectoryStringResources.ApplicationAreaIdBoundsErrorText)
            End If

            If String.IsNullOrWhiteSpace(description) Then
                Throw New ArgumentException(My.Resources.DirectoryStringResources.ApplicationAreaDescNullErrorText)
            End If

            Using _conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' The upsert is keyed on applicationAreaId alone, so registering again overwrites
                ' the description and version, even with a lower version.
                Dim sql As String = "IF NOT EXISTS(SELECT applicationAreaId FROM [RegisteredApplicationAreas] WHERE applicationAreaId = @ApplicationAreaId) "
                sql += "INSERT INTO [RegisteredApplicationAreas] (applicationAreaId, Description, Version) VALUES (@ApplicationAreaId,@Description,@AppVersion) "
                sql += "ELSE "
                ' The SET includes applicationAreaId, but it is assigned the value it was matched
                ' on, so the key does not change.
                sql += "UPDATE [RegisteredApplicationAreas] SET applicationAreaId=@ApplicationAreaId, Description=@Description, Version=@AppVersion WHERE applicationAreaid = @ApplicationAreaId "

                Using oCmd As New SqlClient.SqlCommand(sql, _conn)

                    With oCmd.Parameters
                        .AddWithValue("@ApplicationAreaId", applicationAreaId)
                        .AddWithValue("@Description", description)
                        ' AddWithValue infers the SQL type from the Single argument, which the
                        ' query method later reads back and casts to Single.
                        .AddWithValue("@AppVersion", version)
                    End With

                    ' The same retry helper used for permissions runs this single upsert.
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(oCmd, 5, 250)

                End Using ' oCmd

            End Using

        Catch ex As Exception
            ___BRDebug.Append(String.Format("Failed to register application : {0}", ex.Message), DebugMode.Default, DebugIndent.None)
            ' App is broken
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Default, "")
        End Try

    End Function

End Class
