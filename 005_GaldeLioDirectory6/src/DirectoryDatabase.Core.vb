Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.DirectoryServices.AccountManagement
Imports GaldeLio.Common6
Imports GaldeLio.Directory6.My.Resources

''' <summary>
''' The Directory: the suite's store of users and contacts, held in a SQL Server database.
''' </summary>
Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Constants"

    Public Const DEFAULT_DATABASE_NAME As String = "GaldeLioDirectory"
    Public Const GALDELIO_GUEST_USERNAME As String = "Guest"
    Public Const GALDELIO_GUEST_CONTACTNAME As String = "Guest"
    Public Const ROOT_CATEGORY_DESC As String = "All Contacts"
    Public Const STANDARD_TOKEN_LENGTH As Integer = 40
    ''' <summary>
    ''' Version of the Directory's application area registration; raising it registers the area again.
    ''' </summary>
    Public Const DIRECTORY_APPAREA_VERSION As Single = 1
    Private Const SCHEMA_RESOURCE_NAME As String = "GaldeLio.Directory6.DirectorySchema.sql"

#End Region

#Region "State"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event ContactCategoriesChanged As ContactCategoriesChangedEventHandler
    Public Event ContactDeleted As ContactDeletedEventHandler
    Public Event ContactLogin As ContactLoginEventHandler
    Public Event ContactLogout As ContactLogoutEventHandler
    Public Event ContactSaved As ContactSavedEventHandler
    Public Event DirectoryClosed As DirectoryClosedEventHandler
    Public Event DirectoryOpened As DirectoryOpenedEventHandler

    ''' <summary>
    ''' Connection strings for which SqlDependency.Start has run, shared by every instance.
    ''' </summary>
    Private Shared ReadOnly _DependencyConnectionStrings As New ConcurrentDictionary(Of String, Boolean)

    Private _IsOpen As Boolean
    Private _IsAzureConnection As Boolean
    Private _ProfileName As String = "Profile1"
    Private _ProductInfo As New ProductInfo
    Private _CurrentUser As Contact
    Private _SqlConnectionSettings As New SqlConnectionSettings
    Private _DatabaseName As String = DEFAULT_DATABASE_NAME
    Private _DirectorySettings As New DirectorySettings
    Private _EventItemsAddedCount As Integer
    Private ReadOnly _EventItemsAddedByTypeCount As New ConcurrentDictionary(Of Integer, Integer)

    Public ReadOnly Property MetricsWatcher As Metrics.ObjectWatcher

    ''' <summary>
    ''' When True (the default), query notifications are started for on-premises servers.
    ''' </summary>
    Public Property UseSqlDependency As Boolean = True

    Public Property BypassSoftwareAccountCheck As Boolean

    Public Sub New()
        Me.New(New ProductInfo)
    End Sub

    Public Sub New(productInfo As ProductInfo)
        _ProductInfo = If(productInfo, New ProductInfo)
        MetricsWatcher = New Metrics.ObjectWatcher(Me)
    End Sub

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return _IsOpen
        End Get
    End Property

    Public ReadOnly Property ProductInfo As ProductInfo
        Get
            Return _ProductInfo
        End Get
    End Property

    Public ReadOnly Property ProfileName As String
        Get
            Return _ProfileName
        End Get
    End Property

    Public Property CurrentUser As Contact
        Get
            Return _CurrentUser
        End Get
        Set(value As Contact)
            _CurrentUser = value
            NotifyPropertyChanged(NameOf(CurrentUser))
            NotifyPropertyChanged(NameOf(IsLoggedIn))
        End Set
    End Property

    Public ReadOnly Property IsLoggedIn As Boolean
        Get
            Return _CurrentUser IsNot Nothing
        End Get
    End Property

    Public Property DatabaseName As String
        Get
            Return _DatabaseName
        End Get
        Set(value As String)
            _DatabaseName = value
            NotifyPropertyChanged(NameOf(DatabaseName))
        End Set
    End Property

    Public Property SqlConnectionSettings As SqlConnectionSettings
        Get
            Return _SqlConnectionSettings
        End Get
        Set(value As SqlConnectionSettings)
            _SqlConnectionSettings = value
            NotifyPropertyChanged(NameOf(SqlConnectionSettings))
        End Set
    End Property

    Public Property DirectorySettings As DirectorySettings
        Get
            Return _DirectorySettings
        End Get
        Set(value As DirectorySettings)
            _DirectorySettings = value
            NotifyPropertyChanged(NameOf(DirectorySettings))
        End Set
    End Property

    ''' <summary>
    ''' The password hashes of a user, written by WriteUserParameters.
    ''' </summary>
    Public Class UserParameters
        Public Property Reference As Integer
        Public Property MetaChecksum1 As String
        Public Property MetaChecksum2 As String
    End Class

    Public Class WriteParams
        Public Property SilentMode As Boolean
        Public Property PreserveLastModifiedDate As Boolean
    End Class

    Public Class TombstoneParams
        Public Property NewGuid As Guid
        Public Property LastModifiedDateUtc As Date?
    End Class

    Public Class ReadContactsParams
        Public Property IncludeDeleted As Boolean
    End Class

#End Region

#Region "Profile"

    Private Function GetProfileFile() As String
        Return IO.Path.Combine(DirectoryShared.GetProfileFolder(_ProfileName), "Directory.xml")
    End Function

    ''' <summary>
    ''' Reads the Directory's location (connection and database name) from the profile folder.
    ''' </summary>
    Public Function LoadProfile(profileName As String, silentMode As Boolean) As Boolean
        _ProfileName = If(String.IsNullOrWhiteSpace(profileName), "Profile1", profileName)
        Try
            Dim file = GetProfileFile()
            If Not IO.File.Exists(file) Then Return False
            Dim doc = XDocument.Load(file)
            Dim connectionString = doc.Root.Element("ConnectionString")?.Value
            If connectionString > "" Then SqlConnectionSettings = New SqlConnectionSettings(connectionString)
            Dim name = doc.Root.Element("DatabaseName")?.Value
            If name > "" Then DatabaseName = name
            Return True
        Catch ex As Exception
            ReportError(ReadingDirectorySettingsErrorText, ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the Directory's location to the profile folder.
    ''' </summary>
    Public Function SaveProfile(silentMode As Boolean) As Boolean
        Try
            Dim file = GetProfileFile()
            If Not SharedMethods.CreateDirectory(IO.Path.GetDirectoryName(file), silentMode) Then Return False
            Dim doc As New XDocument(New XElement("Directory",
                                                  New XElement("ConnectionString", SqlConnectionSettings.ConnectionString),
                                                  New XElement("DatabaseName", DatabaseName)))
            doc.Save(file)
            Return True
        Catch ex As Exception
            ReportError(WritingDirectorySettingsErrorText, ex, silentMode, False)
            Return False
        End Try
    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Reads the Directory settings from the open database into DirectorySettings.
    ''' </summary>
    Public Function ReadSettings(silentMode As Boolean) As LoadSettingsResultEnum
        Try
            Using connection = SqlConnectionSettings.GetDatabaseConnection(DatabaseName, silentMode)
                If connection Is Nothing Then Return LoadSettingsResultEnum.LocationError
                Dim settings As New DirectorySettings
                Dim result = ReadSettingsFromConnection(settings, connection)
                DirectorySettings = settings
                Return result
            End Using
        Catch ex As Exception
            ReportError(ReadingDirectorySettingsErrorText, ex, silentMode, False)
            Return LoadSettingsResultEnum.LocationError
        End Try
    End Function

    ''' <summary>
    ''' Fills settings from the Settings table (Name, Value) of an open connection.
    ''' </summary>
    Public Shared Function ReadSettingsFromConnection(settings As DirectorySettings, connection As SqlConnection) As LoadSettingsResultEnum
        Dim found = False
        Using command As New SqlCommand("SELECT [Name],[Value] FROM [Settings]", connection)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim prop = GetType(DirectorySettings).GetProperty(CStr(reader("Name")))
                    If prop Is Nothing OrElse Not prop.CanWrite OrElse IsDBNull(reader("Value")) Then Continue While
                    prop.SetValue(settings, Convert.ChangeType(reader("Value"), prop.PropertyType, Globalization.CultureInfo.InvariantCulture))
                    found = True
                End While
            End Using
        End Using
        Return If(found, LoadSettingsResultEnum.Success, LoadSettingsResultEnum.NoSettingsFound)
    End Function

    ''' <summary>
    ''' Stores settings in the Settings table and makes them the current DirectorySettings.
    ''' </summary>
    Public Function WriteSettings(settings As DirectorySettings) As BooleanResult
        If settings Is Nothing Then Return New BooleanResult With {.FailMessage = NoParamsErrorText}
        Try
            Using connection = SqlConnectionSettings.GetDatabaseConnection(DatabaseName, True)
                Using command As New SqlCommand("IF EXISTS (SELECT 1 FROM [Settings] WHERE [Name]=@Name) UPDATE [Settings] SET [Value]=@Value WHERE [Name]=@Name ELSE INSERT INTO [Settings] ([Name],[Value]) VALUES (@Name,@Value)", connection)
                    Dim nameParameter = command.Parameters.Add("@Name", SqlDbType.NVarChar, 128)
                    Dim valueParameter = command.Parameters.Add("@Value", SqlDbType.NVarChar)
                    For Each name In DirectorySettings.SettingNames
                        nameParameter.Value = name
                        valueParameter.Value = Convert.ToString(GetType(DirectorySettings).GetProperty(name).GetValue(settings), Globalization.CultureInfo.InvariantCulture)
                        command.ExecuteNonQuery()
                    Next
                End Using
            End Using
            DirectorySettings = settings
            Return BooleanResult.TrueResult
        Catch ex As Exception
            Dim message = ReportError(Nothing, SavingDirectorySettingsErrorText, ex, True, False)
            Return New BooleanResult(message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The stored settings, read afresh from the database.
    ''' </summary>
    Public Async Function ReadSettingsFromDatabaseAsync() As Task(Of ObjectResult(Of DirectorySettings))
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Dim settings As New DirectorySettings
                ReadSettingsFromConnection(settings, connection)
                Return New ObjectResult(Of DirectorySettings)(settings)
            End Using
        Catch ex As Exception
            Dim message = ReportError(Nothing, ReadingDirectorySettingsErrorText, ex, True, False)
            Return New ObjectResult(Of DirectorySettings)(message, ex)
        End Try
    End Function

    Public Function ReadContactCategoriesLastModifiedDate() As Date
        Return ReadSettingDate("ContactCategoriesLastModified")
    End Function

    Public Function ReadSecurityGroupsLastModifiedDate() As Date
        Return ReadSettingDate("SecurityGroupsLastModified")
    End Function

    ''' <summary>
    ''' A UTC date stored in the Settings table, or Date.MinValue.
    ''' </summary>
    Private Function ReadSettingDate(name As String) As Date
        Try
            Using connection = SqlConnectionSettings.GetDatabaseConnection(DatabaseName, True)
                Using command As New SqlCommand("SELECT [Value] FROM [Settings] WHERE [Name]=@Name", connection)
                    command.Parameters.AddWithValue("@Name", name)
                    Dim value = command.ExecuteScalar()
                    Dim result As Date
                    If value IsNot Nothing AndAlso Date.TryParse(CStr(value), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind, result) Then Return result
                End Using
            End Using
        Catch ex As Exception
            Append($"Failed to read setting {name} : {ex.Message}")
        End Try
        Return Date.MinValue
    End Function

    Public Sub WriteContactCategoriesLastModifiedDate(lastModifiedUtc As Date)
        WriteSettingValue("ContactCategoriesLastModified", lastModifiedUtc.ToString("o"))
    End Sub

    Public Sub WriteSecurityGroupsLastModifiedDate(lastModifiedUtc As Date)
        WriteSettingValue("SecurityGroupsLastModified", lastModifiedUtc.ToString("o"))
    End Sub

    Private Sub WriteSettingValue(name As String, value As String)
        Try
            Using connection = SqlConnectionSettings.GetDatabaseConnection(DatabaseName, True)
                Using command As New SqlCommand("IF EXISTS (SELECT 1 FROM [Settings] WHERE [Name]=@Name) UPDATE [Settings] SET [Value]=@Value WHERE [Name]=@Name ELSE INSERT INTO [Settings] ([Name],[Value]) VALUES (@Name,@Value)", connection)
                    command.Parameters.AddWithValue("@Name", name)
                    command.Parameters.AddWithValue("@Value", value)
                    command.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Append($"Failed to write setting {name} : {ex.Message}")
        End Try
    End Sub

#End Region

#Region "Schema"

    ''' <summary>
    ''' Checks that the Directory's tables are present, and creates the missing ones from the schema script.
    ''' </summary>
    Private Async Function ValidateDatabaseAsync(connection As SqlConnection, sqlConnectionString As String, silentMode As Boolean) As Task(Of Boolean)
        Try
            Dim script As String
            Using stream = GetType(DirectoryDatabase).Assembly.GetManifestResourceStream(SCHEMA_RESOURCE_NAME)
                Using reader As New IO.StreamReader(stream)
                    script = reader.ReadToEnd
                End Using
            End Using
            For Each batch In Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                If String.IsNullOrWhiteSpace(batch) Then Continue For
                Using command As New SqlCommand(batch, connection)
                    Await command.ExecuteNonQueryAsync()
                End Using
            Next
            Return True
        Catch ex As Exception
            ReportError($"checking the tables of the Directory database '{DatabaseName}'", ex, silentMode, False)
            Return False
        End Try
    End Function

#End Region

#Region "Security groups, categories and permissions"

    ''' <summary>
    ''' The groups a new Directory starts with; the first is the administrators' group (reference 1).
    ''' </summary>
    Private Shared Function GetDefaultSecurityGroups() As List(Of (Name As String, Guid As Guid))
        Return {"Administrators", "Producers", "Presenters", "New Users"}.Select(Function(n) (n, ModGeneral.GetGuidForString(n))).ToList
    End Function

    ''' <summary>
    ''' Returns Nothing when the groups cannot be read.
    ''' </summary>
    Public Async Function ReadSecurityGroupsAsync(silentMode As Boolean) As Task(Of List(Of SecurityGroup))
        Try
            Dim groups As New List(Of SecurityGroup)
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using command As New SqlCommand("SELECT [Reference],[Guid],[ParentReference],[SortKey],[Description] FROM [SecurityGroups] ORDER BY [SortKey],[Description]", connection)
                    Using reader = Await command.ExecuteReaderAsync()
                        While Await reader.ReadAsync()
                            groups.Add(New SecurityGroup With {
                                .Reference = CInt(reader("Reference")),
                                .Guid = SafeItem(Of Guid)(reader, "Guid", Guid.Empty),
                                .ParentReference = SafeItem(Of Integer)(reader, "ParentReference", 0),
                                .SortKey = SafeItem(Of Integer)(reader, "SortKey", 0),
                                .Description = SafeItem(reader, "Description", "")})
                        End While
                    End Using
                End Using
            End Using
            Return groups
        Catch ex As Exception
            Append($"Failed to read security groups : {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The reference of a category and of all categories below it, as text.
    ''' </summary>
    Private Shared Function GetChildCategoriesReferenceList(category As Category) As List(Of String)
        Dim result As New List(Of String) From {category.Reference.ToString(Globalization.CultureInfo.InvariantCulture)}
        For Each child In category.Categories
            result.AddRange(GetChildCategoriesReferenceList(child))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Permissions stored on the user even where the security group holds the same value: the
    ''' station access of the log area (2004), which is set per user.
    ''' </summary>
    Private Shared Function GetAlwaysWrittenPersonalPermissions() As PermissionsList
        Dim result As New PermissionsList
        result.Items.Add(New Permission(0, MyriadPlayoutSecurity.PermissionId.ModifyProgrammes, DirectoryShared.MyriadPlayoutPermissionsEnum.RestrictStationAccess, "", False))
        result.Items.Add(New Permission(0, MyriadPlayoutSecurity.PermissionId.ModifyProgrammes, DirectoryShared.MyriadPlayoutPermissionsEnum.AllowedStationHours, "", False))
        Return result
    End Function

    ''' <summary>
    ''' The contact's own permission rows, or Nothing when none can be read.
    ''' </summary>
    Public Async Function ReadContactPermissionsAsync(contactReference As Integer, silentMode As Boolean) As Task(Of PermissionsList)
        Try
            Dim result As New PermissionsList
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using command As New SqlCommand("SELECT [ApplicationAreaId],[PermissionId],[Data] FROM [ContactPermissions] WHERE [ContactReference]=@ContactReference", connection)
                    command.Parameters.AddWithValue("@ContactReference", contactReference)
                    Using reader = Await command.ExecuteReaderAsync()
                        While Await reader.ReadAsync()
                            result.Items.Add(New Permission(0, CInt(reader("ApplicationAreaId")), CInt(reader("PermissionId")), reader("Data") & "", False))
                        End While
                    End Using
                End Using
            End Using
            Return result
        Catch ex As Exception
            Append($"Failed to read contact permissions : {ex.Message}")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the contact's permissions: its security group's, then its own rows over them (while
    ''' UseSecurityGroupDefaults is set, only its rows on the always-written list).
    ''' </summary>
    Private Async Function ReadPermissionsForContactAsync(contact As Contact, silentMode As Boolean) As Task
        Dim permissions As PermissionsList = Nothing
        Try
            permissions = Await ReadSecurityGroupPermissionsAsync(contact.SecurityGroup, silentMode)
        Catch ex As Exception
            permissions = New PermissionsList
        End Try
        Dim personal = Await ReadContactPermissionsAsync(contact.Reference, silentMode)
        If personal IsNot Nothing Then
            Dim alwaysWritten = GetAlwaysWrittenPersonalPermissions()
            For Each p In personal.Items.Where(Function(own) Not contact.UseSecurityGroupDefaults OrElse alwaysWritten.Items.Contains(own))
                permissions.Items.Remove(p)
                permissions.Items.Add(p)
            Next
        End If
        contact.PermissionsCollection = permissions
        contact.DirectoryPermissions.SyncFromPermissions(permissions)
    End Function

#End Region

#Region "Logging in and out"

    ''' <summary>
    ''' Throws a DirectoryException when the contact may not log in: no login name, a system or
    ''' (unless bypassed) software account, a disabled account or one whose access has ended.
    ''' </summary>
    Public Sub CheckContactCanLogin(contact As Contact, allowSoftwareAccount As Boolean)
        If contact Is Nothing OrElse String.IsNullOrWhiteSpace(contact.LoginName) Then Throw New DirectoryException(CannotLoginNoUsernameErrorText)
        If contact.IsSystemAccount Then Throw New DirectoryException(SystemAccountCannotLoginAsSystemErrorText)
        If contact.IsSoftwareAccount AndAlso Not allowSoftwareAccount AndAlso Not BypassSoftwareAccountCheck Then Throw New DirectoryException(CannotLoginSoftwareAccountErrorText)
        If contact.LoginDisabled OrElse contact.IsDeleted Then Throw New DirectoryException(CannotLoginAccountDisabledErrorText)
        If contact.AccessEndUtc.HasValue AndAlso contact.AccessEndUtc.Value < Date.UtcNow Then Throw New DirectoryException(CannotLoginAccountExpiredErrorText)
    End Sub

    ''' <summary>
    ''' Checks a user's password (and one-time code where one is needed) and returns the contact.
    ''' Throws a DirectoryException when the login is refused, and an OTPCodeNeededException when
    ''' the user has a one-time key and no code was given.
    ''' </summary>
    Public Async Function ValidateLoginWithOTPAsync(username As String,
                                                    passwordPlain As String,
                                                    verifyUserCode As Boolean,
                                                    userCode As String,
                                                    isRemoteAuthentication As Boolean) As Task(Of Contact)
        EnterMethod2(DebugMode.Logon, username)
        Try
            If Not _IsOpen Then Throw New DirectoryException(LoginRequiresOpenDirectoryErrorText)
            If String.IsNullOrWhiteSpace(username) Then Throw New DirectoryException(NoLoginNameSuppliedErrorText)

            Dim contact = Await ReadContactAsync(username.Trim, True)
            If contact Is Nothing Then
                Await AddLoginFailedEventAsync(0, username)
                Throw New DirectoryException(UsernamePasswordNoMatchErrorText)
            End If

            CheckContactCanLogin(contact, False)

            If Not CheckPassword(contact, passwordPlain) Then
                Await AddLoginFailedEventAsync(contact.Reference, username)
                Throw New DirectoryException(UsernamePasswordNoMatchErrorText)
            End If

            Dim mfaEnabled = DirectorySettings.IsMFAEnabled AndAlso Not contact.LoginDisableMFA AndAlso
                If(isRemoteAuthentication, DirectorySettings.IsMFAEnabledRemoteAuth, DirectorySettings.IsMFAEnabledLocalAuth)
            If mfaEnabled AndAlso (contact.HasOTPKey OrElse (isRemoteAuthentication AndAlso DirectorySettings.IsMFARequiredRemoteAuth)) Then
                If Not verifyUserCode OrElse String.IsNullOrWhiteSpace(userCode) Then Throw New OTPCodeNeededException(OTPIsRequiredText)
                If Await VerifyUserOTPCodeAsync(contact.Reference, userCode) <> VerifyUserOTPCodeResult.Verified Then
                    Await AddLoginFailedEventAsync(contact.Reference, username)
                    Throw New DirectoryException(UserPassOTPNotMatchErrorText)
                End If
            End If

            Return contact
        Finally
            ExitMethod2(DebugMode.Logon, "")
        End Try
    End Function

    ''' <summary>
    ''' LDAP users are checked by the LDAP server, others against the stored BCrypt hash, then the
    ''' MD5 hash; an account without a password accepts a blank one when the settings allow it.
    ''' </summary>
    Private Function CheckPassword(contact As Contact, passwordPlain As String) As Boolean
        If contact.UseLDAPAuth AndAlso DirectorySettings.IsLDAPEnabled Then
            Try
                Call New LdapAuthenticator().Authenticate(contact, DirectorySettings, passwordPlain)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
        If contact.BrPassword > "" Then Return DirectoryShared.VerifyBrPassword(If(passwordPlain, ""), contact.BrPassword)
        If contact.PasswordMd5 > "" Then Return DirectoryShared.Md5IsSame(If(passwordPlain, ""), contact.PasswordMd5)
        Return DirectorySettings.AllowBlankPasswords AndAlso String.IsNullOrEmpty(passwordPlain)
    End Function

    Private Async Function AddLoginFailedEventAsync(contactReference As Integer, username As String) As Task
        Await AddEventAsync(New EventItem(201, DirectoryDatabaseEventsEnum.LoginFailed, $"{LoginFailedEventInfoText} {username}", DirectoryEventStatusEnum.Failed) With {.ContactReference = contactReference})
    End Function

    ''' <summary>
    ''' Checks the user and makes it the current user.
    ''' </summary>
    Public Async Function LoginAsync(username As String, passwordPlain As String, verifyUserCode As Boolean, userCode As String) As Task(Of Contact)
        Dim contact = Await ValidateLoginWithOTPAsync(username, passwordPlain, verifyUserCode, userCode, False)
        Return If(LoginContact(contact, True), contact, Nothing)
    End Function

    ''' <summary>
    ''' Makes an already checked contact the current user, logs the login and raises ContactLogin.
    ''' Returns False (or throws, when not silent) if the contact may not log in.
    ''' </summary>
    Public Function LoginContact(contact As Contact, silentMode As Boolean) As Boolean
        Try
            CheckContactCanLogin(contact, True)
        Catch ex As Exception
            If Not silentMode Then Throw
            Append($"Login refused : {ex.Message}", DebugMode.Logon, DebugIndent.None)
            Return False
        End Try
        If IsLoggedIn Then Call LogoutAsync()
        CurrentUser = contact
        Call AddEventAsync(New EventItem(201, DirectoryDatabaseEventsEnum.UserLogin, $"{LoginEventInfoText} {_ProductInfo.ProductName}", DirectoryEventStatusEnum.Success) With {.ContactReference = contact.Reference})
        MetricsWatcher.TrackEvent("UserLogin")
        RaiseEvent ContactLogin(Me, EventArgs.Empty)
        Return True
    End Function

    ''' <summary>
    ''' The contact's latest successful login event, or Nothing.
    ''' </summary>
    Public Async Function ReadContactLastLoginAsync(contactReference As Integer, silentMode As Boolean) As Task(Of EventItem)
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using command As New SqlCommand("SELECT TOP 1 [Reference] FROM [Events] WHERE [ContactReference]=@ContactReference AND [ApplicationAreaId]=201 AND [EventId]=@EventId AND [Status]=@Status ORDER BY [EventDateTimeUtc] DESC", connection)
                    command.Parameters.AddWithValue("@ContactReference", contactReference)
                    command.Parameters.AddWithValue("@EventId", CInt(DirectoryDatabaseEventsEnum.UserLogin))
                    command.Parameters.AddWithValue("@Status", CInt(DirectoryEventStatusEnum.Success))
                    Dim reference = Await command.ExecuteScalarAsync()
                    If reference Is Nothing OrElse IsDBNull(reference) Then Return Nothing
                    Return Await ReadEventAsync(CInt(reference), silentMode)
                End Using
            End Using
        Catch ex As Exception
            Append($"Failed to read the last login : {ex.Message}")
            Return Nothing
        End Try
    End Function

    Public Async Function LogoutAsync() As Task
        If _CurrentUser Is Nothing Then Exit Function
        Dim reference = _CurrentUser.Reference
        CurrentUser = Nothing
        Await AddEventAsync(New EventItem(201, DirectoryDatabaseEventsEnum.UserLogout, $"{LogoutEventInfoText} {_ProductInfo.ProductName}", DirectoryEventStatusEnum.Success) With {.ContactReference = reference})
        RaiseEvent ContactLogout(Me, EventArgs.Empty)
    End Function

    ''' <summary>
    ''' The issuer name shown in authenticator apps: the company name of the settings, else the Directory's.
    ''' </summary>
    Public Function GetOTPIssuer() As String
        Return If(DirectorySettings?.CompanyName > "", DirectorySettings.CompanyName, DirectoryShared.DIRECTORY_DESCRIPTION)
    End Function

    ''' <summary>
    ''' The full name of the Windows user, or the login name when the account store can't be reached.
    ''' </summary>
    Public Shared Function GetWindowsUserFullName() As String
        Try
            Using context As New PrincipalContext(ContextType.Machine)
                Using user = UserPrincipal.FindByIdentity(context, Environment.UserName)
                    If user?.DisplayName > "" Then Return user.DisplayName
                End Using
            End Using
        Catch ex As Exception
            Append($"Failed to read the Windows user name : {ex.Message}")
        End Try
        Return Environment.UserName
    End Function

#End Region

End Class
