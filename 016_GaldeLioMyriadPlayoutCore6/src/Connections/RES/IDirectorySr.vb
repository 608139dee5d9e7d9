' Declares the asynchronous contract for reading and writing the directory: settings, contacts,
' accounts and passwords, security tokens, contact categories, security groups and their
' permissions, registered application areas and events, history and a user summary report. Every
' member returns a Task wrapping a result type such as ObjectResult, BooleanResult, IntegerResult,
' StringResult, DateTimeResult or CreateAccountResult, so outcomes and failure details travel
' inside that result. Contacts are addressed by an integer reference in most members, with Guid
' and login-name lookups alongside.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.DirectoryDatabase
Imports GaldeLio.MyriadCore6.Connections.RES

Namespace Connections.RES
''' <summary>
''' Base interface for the Directory Service, in both the client and servers
''' </summary>
Public Interface IDirectorySr

    ''' <summary>
    ''' Passed to WriteDirectorySettingsWithParams; a newly created instance has
    ''' WriteAuthProviderSettings set to False.
    ''' </summary>
    Class WriteDirectorySettingsParams
        ''' <summary>
        ''' If you update any of the Auth Provider settings you MUST Stop and Start the Connection Service to apply the changes.
        ''' </summary>
        Property WriteAuthProviderSettings As Boolean
    End Class
    Function ReadDirectorySettings() As Task(Of ObjectResult(Of DirectorySettings))
    Function WriteDirectorySettingsWithParams(settings As DirectorySettings, params As WriteDirectorySettingsParams) As Task(Of BooleanResult)

    Function GetNewContact() As Task(Of ObjectResult(Of Contact))
    ''' <summary>
    ''' The three lookups below differ only in the key used: integer reference, Guid or login name.
    ''' </summary>
    Function ReadContact(contactReference As Integer) As Task(Of ObjectResult(Of Contact))
    Function ReadContactByGuid(contactGuid As Guid) As Task(Of ObjectResult(Of Contact))
    Function ReadContactByLoginName(loginName As String) As Task(Of ObjectResult(Of Contact))
    Function ReadContacts(params As IConnectionBase.ReadContactsParams) As Task(Of ObjectResult(Of List(Of FilteredContact)))
    ''' <summary>
    ''' Only used by the SmoothStream server
    ''' </summary>
    Function ReadAllContactsWithStreamUrl() As Task(Of ObjectResult(Of List(Of ContactUrlStreamInfo)))
    ''' <summary>
    ''' modifiedSinceUtc is a nullable Date, so Nothing is a valid argument, and the element type is
    ''' passed alongside it.
    ''' </summary>
    Function ReadContactsModifiedSince(elementType As GaldeLio.Directory6.DirectoryElementTypeEnum, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult)))
    Function WriteContact(contact As Contact) As Task(Of IntegerResult)
    ''' <summary>
    ''' Same as WriteContact but with an extra WriteParams argument; both return an IntegerResult
    ''' rather than a Boolean.
    ''' </summary>
    Function WriteContactWithParams(contact As Contact, params As WriteParams) As Task(Of IntegerResult)

    ''' <summary>
    ''' Takes TombstoneParams and is a separate operation from DeleteContact below, which takes only
    ''' the reference.
    ''' </summary>
    Function TombstoneContact(contactReference As Integer, params As TombstoneParams) As Task(Of BooleanResult)
    ''' <summary>
    ''' Deletes the specified contact, including the contact's S3 media.
    ''' </summary>
    Function DeleteContact(contactReference As Integer) As Task(Of BooleanResult)

    Class DirectoryUserCounts
        Property NumberCurrentlyEnabledUserAccounts As Integer
        ''' <summary>
        ''' Nullable, so Nothing is a possible value distinct from zero.
        ''' </summary>
        Property MaximumNumberOfUserAccounts As Integer?
    End Class

    Function ReadDirectoryUserCounts() As Task(Of ObjectResult(Of DirectoryUserCounts))

    ''' <summary>
    ''' The Exception constructor hands the exception to ResultBase. The two-argument constructor
    ''' sets both a password and FailMessage, so a result carrying a fail message may still hold a
    ''' NewPassword value.
    ''' </summary>
    Class CreateAccountResult
        Inherits ResultBase
        Property NewPassword As String

        Sub New()
        End Sub

        Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Sub New(newPassword As String)
            Me.NewPassword = newPassword
        End Sub

        Sub New(newPassword As String, failMessage As String)
            Me.NewPassword = newPassword
            Me.FailMessage = failMessage
        End Sub
    End Class

    ''' <summary>
    ''' Permissions are requested as plain strings, and any generated password comes back in
    ''' CreateAccountResult.NewPassword.
    ''' </summary>
    Function CreateSoftwareAccount(loginName As String, fullName As String, requestedPermissions As List(Of String)) As Task(Of CreateAccountResult)

    Function ClearUserOTPKey(contactReference As Integer) As Task(Of BooleanResult)


    Function SetUserPassword(contactReference As Integer, newPasswordMD5 As String) As Task(Of BooleanResult)

    Function ReadUserParameters(contactReference As Integer) As Task(Of StringResult)
    ''' <summary>
    ''' Unlike ReadUserParameters, this takes no contact reference, so the user being written is not
    ''' identified by any separate argument.
    ''' </summary>
    Function WriteUserParameters([params] As String) As Task(Of BooleanResult)


    Function ReadUserSecurityTokens(contactReference As Integer) As Task(Of ObjectResult(Of List(Of UserSecurityToken)))
    Function IssueUserSecurityToken([params] As IssueUserSecurityTokenParams) As Task(Of ObjectResult(Of UserSecurityToken))
    ''' <summary>
    ''' Deleting and revoking a token are separate operations, each with its own parameter type.
    ''' </summary>
    Function DeleteUserSecurityToken([params] As DeleteTokenParams) As Task(Of BooleanResult)
    Function RevokeUserSecurityToken([params] As RevokeTokenParams) As Task(Of BooleanResult)

    ''' <summary>
    ''' Used by the category and security-group writes, each of which also has a matching read of
    ''' its last-modified date returning DateTimeResult.
    ''' </summary>
    Class WritePropertiesParams
        Property LastModifiedDateUtc As Date?
    End Class


    Function ReadContactCategoriesLastModifiedDate() As Task(Of DateTimeResult)
    Function ReadContactCategories() As Task(Of ObjectResult(Of List(Of Category)))
    Function WriteContactCategories(categories As List(Of Category), params As WritePropertiesParams) As Task(Of BooleanResult)

    Function ReadSecurityGroupsLastModifiedDate() As Task(Of DateTimeResult)
    ''' <summary>
    ''' Callers still compile but get a warning pointing them to ReadSecurityGroups, which has the
    ''' same return type.
    ''' </summary>
    <Obsolete("Use `ReadSecurityGroups` instead.")>
    Function ReadContactSecurityGroups() As Task(Of ObjectResult(Of List(Of SecurityGroup)))

    Function ReadSecurityGroups() As Task(Of ObjectResult(Of List(Of SecurityGroup)))
    Function WriteSecurityGroups(groups As List(Of SecurityGroup), params As WritePropertiesParams) As Task(Of BooleanResult)

    ''' <summary>
    ''' Returns a complete list of permissions that can be set for users
    ''' </summary>
    Function ReadContactApplicationPermissionInfos() As Task(Of ObjectResult(Of List(Of ApplicationPermissionInfo)))
    ''' <summary>
    ''' Permissions can be read for both contacts and security groups as a PermissionsList, but this
    ''' interface offers a write only for security groups.
    ''' </summary>
    Function ReadContactPermissions(contactReference As Integer) As Task(Of ObjectResult(Of PermissionsList))

    Function ReadSecurityGroupPermissions(securityGroupReference As Integer) As Task(Of ObjectResult(Of PermissionsList))
    Function WriteSecurityGroupPermissions(securityGroupReference As Integer, permissions As PermissionsList) As Task(Of BooleanResult)


    ''' <summary>
    ''' Get the directories registered application areas
    ''' </summary>
    ''' <returns>The resulting list of key pair values (Id and Name)</returns>
    Function ReadRegisteredApplicationAreas() As Task(Of ObjectResult(Of List(Of KeyValuePair(Of Integer, String))))
    ''' <summary>
    ''' Get the list of registered events for a specific application area
    ''' </summary>
    ''' <param name="applicationAreaId">The reference of the application area for which to retrieve the events</param>
    ''' <returns>The resulting list of key pair values (Id and Name)</returns>
    Function ReadRegisteredEvents(applicationAreaId As Integer) As Task(Of ObjectResult(Of List(Of KeyValuePair(Of Integer, String))))

    Function ReadDirectoryLocationNames() As Task(Of ObjectResult(Of List(Of String)))

    ''' <summary>
    ''' Only AffectedHourUtc is nullable; the unset integer filters default to 0 and the unset dates
    ''' default to DateTime.MinValue, so callers cannot leave those fields empty.
    ''' </summary>
    Class ReadDirectoryHistoryParams
        Property ApplicationAreaId As Integer
        Property EventId As Integer
        Property StartDateTimeUtc As DateTime
        Property EndDateTimeUtc As DateTime
        Property EventType As EventTypeFilterEnum
        Property SuccessType As EventsSearchParams.DirectoryEventStatusTypeEnum
        Property ContactReference As Integer
        Property LocationName As String
        Property StationName As String
        Property Notes As String
        ''' <summary>
        ''' Applies to the Notes filter above.
        ''' </summary>
        Property NotesIsWholeWord As Boolean
        Property AffectedHourUtc As Date?
        Property ItemReference As String
    End Class

    Function ReadDirectoryHistory(ByVal params As ReadDirectoryHistoryParams) As Task(Of ObjectResult(Of List(Of Directory6.EventItem)))

    Function ReadUserSummaryReport() As Task(Of ObjectResult(Of List(Of MyriadDatabaseCore6.Reports.ReportItem)))

End Interface
End Namespace
