#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports GaldeLio.Common6
Imports GaldeLio.Common6.CommonMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

#End Region

Namespace Replication

    Partial Public Class MyriadDatabaseReplicationPartner
        Implements IReplicationPartner

#Region " Public Methods "

#Region " Directory "

        Public Async Function WriteSecurityGroupsAsync(groups As List(Of SecurityGroup), setLastModifiedDateUtc As Date) As Task(Of BooleanResult) Implements IReplicationPartner.WriteSecurityGroupsAsync

            Try
                Dim result As BooleanResult = Await DirectoryDatabase.WriteSecurityGroupsAsync(groups)

                ' Nothing for a Date is Date.MinValue, so passing the default skips the date
                ' stamp. The date is written only after a successful group write, so a failed
                ' write never advances it.
                If IsSuccess(result) AndAlso (setLastModifiedDateUtc > Nothing) Then
                    DirectoryDatabase.WriteSecurityGroupsLastModifiedDate(setLastModifiedDateUtc)
                End If

                Return result

            Catch ex As Exception
                ' Failures come back as a result carrying the exception, so the partner never sees
                ' a faulted task from this call.
                Return New BooleanResult(ex)
            End Try

        End Function

        Public Async Function ReadSecurityGroupPermissionsAsync(groupReference As Integer) As Task(Of ObjectResult(Of PermissionsList)) Implements IReplicationPartner.ReadSecurityGroupPermissionsAsync

            Try
                Dim permissions As PermissionsList = Await DirectoryDatabase.ReadSecurityGroupPermissionsAsync(groupReference, True)
                Return New ObjectResult(Of PermissionsList)(permissions)

            Catch ex As Exception
                Return New ObjectResult(Of PermissionsList)(ex)
            End Try

        End Function

        Public Async Function WriteSecurityGroupPermissionsAsync(securityGroupReference As Integer, thePermissions As PermissionsList) As Task(Of BooleanResult) Implements IReplicationPartner.WriteSecurityGroupPermissionsAsync

            Try
                Await DirectoryDatabase.WriteSecurityGroupPermissionsAsync(securityGroupReference, thePermissions, True)
                ' Success is reported only when the write completed without throwing.
                Return New BooleanResult(True)

            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try

        End Function

        Public Async Function ReadContactCategoriesLastModifiedDateAsync() As Task(Of DateTimeResult) Implements IReplicationPartner.ReadContactCategoriesLastModifiedDateAsync
            ' Awaiting a completed task lets this Async method run synchronously. An exception
            ' from the read faults the returned task rather than coming back as an error result as
            ' in the methods above.
            Await Task.CompletedTask
            Return New DateTimeResult(DirectoryDatabase.ReadContactCategoriesLastModifiedDate())
        End Function

        Public Async Function ReadSecurityGroupsLastModifiedDateAsync() As Task(Of DateTimeResult) Implements IReplicationPartner.ReadSecurityGroupsLastModifiedDateAsync
            ' Same pattern as above: an exception faults the task instead of becoming a
            ' DateTimeResult.
            Await Task.CompletedTask
            Return New DateTimeResult(DirectoryDatabase.ReadSecurityGroupsLastModifiedDate())
        End Function

        Public Async Function OpenStationAsync(stationId As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.OpenStationAsync
            Await Task.CompletedTask

            ' As the internal operations in opening or creating a station are all
            ' asynchronous, we could continue here and return to the remote
            ' partner immediately. However, it can be argued that it would be
            ' more sensible to wait until the local station is actually open
            ' before we accept any property and attribute changes for it.

            ' Hmmm. But, if we leave a BlockingOpenStation process running while
            ' we then wait say 15 seconds before timing out, then the delaying
            ' effect of actually opening the station in the first place is
            ' performed in the Playout app so that a shorter wait time could be
            ' specified in the Directory session (as per the DirectorySessionDefaults).

            Return BooleanResult.TrueResult()
        End Function


#End Region

#End Region

    End Class

End Namespace
