' Exposes the local directory database to replication through the IReplicationPartner contract,
' covering contact user parameters, tombstones, contact categories and security groups. Each
' method forwards to one DirectoryDatabase call and hands back its result, wrapped in an
' ObjectResult or BooleanResult where data is returned. The methods with a Try block turn a thrown
' exception into a failed result instead of letting it escape. Opening the database needs no work
' here.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Directory6

Namespace Replication

  Partial Public Class MyriadDatabaseReplicationPartner
    Implements IReplicationPartner

    Public Async Function ReadUserParametersAsync(contactReference As Integer) As Task(Of ObjectResult(Of DirectoryDatabase.UserParameters)) _
        Implements IReplicationPartner.ReadUserParametersAsync
      Try
        Dim contact = Await DirectoryDatabase.ReadContactAsync(contactReference, True)

        ' Only the contact reference and its PasswordMd5 (as MetaChecksum1) are carried over;
        ' every other UserParameters member keeps its default value.
        Dim params = New DirectoryDatabase.UserParameters With {
            .Reference = contact.Reference,
            .MetaChecksum1 = contact.PasswordMd5
        }

        Return New ObjectResult(Of DirectoryDatabase.UserParameters)(params)
      Catch ex As Exception
        Return New ObjectResult(Of DirectoryDatabase.UserParameters)(ex)
      End Try
    End Function

    Public Async Function WriteUserParametersAsync(params As DirectoryDatabase.UserParameters) As Task(Of BooleanResult) _
        Implements IReplicationPartner.WriteUserParametersAsync
      ' There is no Try block here, so an exception from WriteUserParameters reaches the caller
      ' through the awaited task instead of becoming a failed BooleanResult.
      Dim result = Await DirectoryDatabase.WriteUserParameters(params, False)

      Return result
    End Function

    ''' <summary>
    ''' Tombstones a contact
    ''' </summary>
    Public Async Function TombstoneContactAsync(reference As Integer, params As DirectoryDatabase.TombstoneParams) As Task(Of BooleanResult) _
        Implements IReplicationPartner.TombstoneContactAsync
      Try
        Dim result = Await DirectoryDatabase.TombstoneContactAsync(reference, params)

        Return result
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

    ''' <summary>
    ''' This reads contact categories from the local database.
    ''' </summary>
    Public Async Function ReadContactCategoriesAsync() As Task(Of ObjectResult(Of List(Of Category))) _
        Implements IReplicationPartner.ReadContactCategoriesAsync
      Try
        Dim categoriesEntries = Await DirectoryDatabase.ReadContactCategoriesAsync(True)

        Return New ObjectResult(Of List(Of Category))(categoriesEntries)
      Catch ex As Exception
        Return New ObjectResult(Of List(Of Category))(ex)
      End Try
    End Function

    Public Async Function OpenDatabaseAsync() As Task(Of BooleanResult) _
        Implements IReplicationPartner.OpenDatabaseAsync
      ' Awaiting an already completed task lets this Async function return at once with a true
      ' result.
      Await Task.CompletedTask

      Return BooleanResult.TrueResult()
    End Function

    ''' <summary>
    ''' This reads security groups from the local database.
    ''' </summary>
    Public Async Function ReadSecurityGroupsAsync() As Task(Of ObjectResult(Of List(Of SecurityGroup))) _
        Implements IReplicationPartner.ReadSecurityGroupsAsync
      Try
        Dim securityGroupEntries = Await DirectoryDatabase.ReadSecurityGroupsAsync(True)

        Return New ObjectResult(Of List(Of SecurityGroup))(securityGroupEntries)
      Catch ex As Exception
        Return New ObjectResult(Of List(Of SecurityGroup))(ex)
      End Try
    End Function
    Public Async Function WriteContactCategoriesAsync(categories As List(Of Category), setLastModifiedDateUtc As DateTime) As Task(Of BooleanResult) _
        Implements IReplicationPartner.WriteContactCategoriesAsync
      Try
        Dim result = Await DirectoryDatabase.WriteContactCategoriesAsync(categories)

        ' Nothing for a DateTime is DateTime.MinValue, so the stamp is written only when the
        ' category write succeeded and a real date was passed; passing Nothing, for example, skips
        ' it.
        If IsSuccess(result) AndAlso setLastModifiedDateUtc > Nothing Then
          ' This call is not awaited and its outcome is not checked, so the returned result
          ' reflects only the category write.
          DirectoryDatabase.WriteContactCategoriesLastModifiedDate(setLastModifiedDateUtc)
        End If

        Return result
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

  End Class

End Namespace
