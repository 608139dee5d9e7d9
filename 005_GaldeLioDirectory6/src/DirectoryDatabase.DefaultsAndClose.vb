Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Threading.Thread
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Localisation
Imports Microsoft.IdentityModel.JsonWebTokens
Imports Microsoft.VisualBasic.Logging

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Private Methods - Insert"

    Private Async Function CheckDefaultDatabaseGroupsAsync(isNewDatabase As Boolean, silentMode As Boolean) As Task(Of Boolean)
        ' This function checks that the database has the required SecurityGroups
        ' Returns True if OK, false if theer was an error
        ' THis function is called when a connection is first made, as that is when we will know if the database file has just been created,
        ' on other occasions, it just closes
        ' isNewDatabase is True if the database file has just been created

        ' Get the groups currently in the database
        Dim groups As List(Of SecurityGroup) = Await ReadSecurityGroupsAsync(silentMode)
        ' A Nothing result means the read failed, so no defaults are seeded. Only an empty table
        ' gets them.
        If groups IsNot Nothing AndAlso groups.Count = 0 Then
            ' If the groups list is empty, then this is a new database, so add the default groups to the database
            Dim defaultGroups As List(Of (Name As String, Guid As Guid)) = GetDefaultSecurityGroups()
            For i As Integer = 0 To defaultGroups.Count - 1
                Dim group As New SecurityGroup With {.Description = defaultGroups(i).Name, .Guid = defaultGroups(i).Guid}
                Dim writtenGroup As SecurityGroup = Await WriteSecurityGroupAsync(group, silentMode)
                ' A group that fails to write is skipped and the loop carries on with the rest.
                If writtenGroup IsNot Nothing AndAlso groups IsNot Nothing Then
                    groups.Add(writtenGroup)
                End If
            Next
        End If

        ' Make sure there is a default category
        Await InsertDefaultGeneralContactsCategoryAsync(silentMode)

        Return True

    End Function


    Private Async Function InsertGuestUserAsync(silentMode As Boolean) As Task(Of Boolean)
        ' Create the special Guest user in the Contact table
        ' Return True if success

        Try

            Using sqlConnection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                ' A missing connection is turned into an exception so the Catch below reports it
                ' and returns False.
                If sqlConnection Is Nothing Then Throw New ArgumentException(My.Resources.DirectoryStringResources.NewConnectionCouldNotBeCreatedErrorText)

                Using sqlCommand As New SqlCommand("SELECT COUNT([Reference]) FROM [Contacts] WHERE LoginName = @LoginName", sqlConnection)
                    sqlCommand.Parameters.AddWithValue("@LoginName", GALDELIO_GUEST_USERNAME)

                    Dim count As Object = Await ExecuteScalarRetryAsync(sqlCommand, 8, 250)
                    ' If the guest already exists, nothing is written and the function returns
                    ' True, so repeated opens add no duplicates.
                    If count = 0 Then
                        ' If the Guest Contact record doesnt exist, create it
                        Dim contact As New Contact With {.Name = GALDELIO_GUEST_CONTACTNAME, .LoginName = GALDELIO_GUEST_USERNAME}
                        contact.LoginCanChangePassword = False
                        contact.LoginMustChangePassword = False
                        contact.AllowLogin = True
                        contact.LoginDisabled = False
                        ' A Password is not set for the guest account, as LoginName Guest1 disallows password login
                        Return Await WriteContactAsync(contact, silentMode)
                    End If
                End Using
            End Using

            Return True

        Catch ex As Exception
            ReportError(My.Resources.DirectoryStringResources.CreatingGuestUserErrorText, ex, silentMode)
            Return False
        End Try

    End Function

#End Region

#Region "Public Methods - Database open"


    Public Async Function CloseDatabaseAsync(silentMode As Boolean) As Task
        ' Close the database

        If Not _IsOpen Then
            ' Closing a directory that is not open only writes a debug line; no event is logged
            ' and nothing is reset.
            Append("Directory Database is not open")
        Else

            Dim directoryClosedEvent As New EventItem With
                        {
                            .EventId = 2,
                            .ApplicationAreaId = 201,
                            .Status = DirectoryEventStatusEnum.Success,
                            .IsSystemEvent = True
                        }
            ' The close event is logged before logout and before CurrentUser is cleared, so it
            ' carries the reference of the user who was signed in.
            If _CurrentUser IsNot Nothing Then
                directoryClosedEvent.ContactReference = _CurrentUser.Reference
            End If
            Await AddEventAsync(directoryClosedEvent)

            If Me.IsLoggedIn Then
                ' Logout
                Await LogoutAsync()
            End If

            ' Set the ConnectionString to match the initial state
            _ProfileName = "Profile1"

            ' Update LastAccessed date in database
            Dim sqlConnectionStringBuilder As New SqlConnectionStringBuilder(Me.SqlConnectionSettings.ConnectionString)
            ' DatabaseName is still the database being closed here; it is reset to the default
            ' only further down, so LastAccessed is written to the right catalog.
            sqlConnectionStringBuilder.InitialCatalog = Me.DatabaseName   ' Set the database in the connection string to point to a new database in the list
            Dim connectionString As String = sqlConnectionStringBuilder.ConnectionString

            ' This must run before _ProductInfo is replaced, because it reads the product name of
            ' the session being closed.
            Await SetDatabaseLastAccessedAsync(connectionString, 0, Date.UtcNow, Me._ProductInfo.ProductName, silentMode)

            _ProductInfo = New ProductInfo
            CurrentUser = Nothing
            Me.DatabaseName = DEFAULT_DATABASE_NAME
            _IsOpen = False
            Me.SqlConnectionSettings = New SqlConnectionSettings
            ' Raised last, so handlers already see a closed directory with its state reset.
            RaiseEvent DirectoryClosed(Me, EventArgs.Empty)

        End If

    End Function

#End Region

End Class
