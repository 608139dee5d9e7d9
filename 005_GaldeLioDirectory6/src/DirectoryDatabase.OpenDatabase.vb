Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseDescription
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6.DirectoryCommon
Imports GaldeLio.Directory6.DirectoryPermissions
Imports GaldeLio.Localisation
Imports Newtonsoft.Json.Linq

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns False, without throwing, when the database is absent and autoCreate is not Always,
    ''' when creation fails, when no connection is obtained, or when the option or schema checks
    ''' fail. Other failures are logged and rethrown.
    ''' </summary>
    Public Async Function OpenDatabaseAsync(databaseName As String,
                                            autoCreate As AutoCreateEnum, silentMode As Boolean) As Task(Of Boolean)

        ' open the Directory database in the specified data source


        Const THIS_METHOD As String = "OpenDatabaseAsync"
        Const DEBUG_MODE As DebugMode = DebugMode.Database

        EnterMethod2(DEBUG_MODE, "", THIS_METHOD)

        Dim dbUseConnection As SqlConnectionStringBuilder = Nothing

        Dim isFirstRun As Boolean

        Dim okay As Boolean = True


        If _CurrentUser IsNot Nothing Then

            Try
                ' A failed logout is ignored so that opening can still go ahead.
                Await Me.LogoutAsync
            Catch ex As Exception
                ' do nothing
            End Try

        End If

        If _IsOpen Then
            ' save current database first
            Await Me.CloseDatabaseAsync(True)
        End If

        Try
            dbUseConnection = New SqlConnectionStringBuilder(_SqlConnectionSettings.ConnectionString)

        Catch ex As Exception
            ' do nothing
        End Try

        Try

            ' This runs before DatabaseName is assigned, so a rejected server leaves the previous
            ' name in place.
            Await ValidateSqlServerSettingsAsync(Me._SqlConnectionSettings)
        Catch ex As Exception

            Throw ' this exception will have the reason/resolution recorded
        End Try


        Me.DatabaseName = databaseName

        ' The match ignores case. For a server name such as "x.database.windows.net" the index is
        ' 2, which counts as Azure.
        _IsAzureConnection =
            Me._SqlConnectionSettings.ServerNameInstance.IndexOf("database.windows.net",
                                                                StringComparison.InvariantCultureIgnoreCase) > 0

        Try

            ' now check the Directory exists in the Database

            Dim createDB As Boolean = False

            ' Existence is checked with the server connection string, before any catalog is added
            ' to it.
            Dim dbExists As Boolean = Await CheckDatabaseExistsAsync(dbUseConnection.ConnectionString, databaseName, True)

            If Not dbExists Then
                ' Only Always leads to creation. Every other value ends the open with False.
                Select Case autoCreate

                    Case AutoCreateEnum.Always
                        ' if database not present create automatically - useful when abbreviating connection strings
                        createDB = True
                        isFirstRun = True

                    Case Else

                        Append("No Directory Database, auto-create not set", DEBUG_MODE, DebugIndent.None)
                        Return False

                End Select

            Else
                createDB = False
            End If

            If createDB Then

                If _
                Not _
                CreateDatabase(dbUseConnection.ConnectionString, databaseName,
                               DatabaseTypeEnum.Directory, "Directory Database", silentMode) Then

                    Append("Creation of Directory Database failed.", DEBUG_MODE, DebugIndent.None)
                    Return False
                End If


                ' The pause and the pool clear come before the new database is opened, so later
                ' connections are made fresh against it.
                Await Task.Delay(1000)

                SqlConnection.ClearAllPools()

            End If

            ' This exact string is the key for SqlDependency.Start and for
            ' _DependencyConnectionStrings. It must be built the same way on every open, or
            ' listening would be started again under a different key.
            Dim sqlConnectionString As String = SanitiseConnectionString(Me.SqlConnectionSettings.ConnectionString)
            sqlConnectionString &= "Initial Catalog=" & databaseName & ";"

            Using linkConnection = Me.SqlConnectionSettings.GetDatabaseConnection(Me.DatabaseName, silentMode)

                ' just using a quick connection here so no need for async
                If linkConnection Is Nothing Then
                    Return False

                End If

                ' We'll just check the options available to the directory connection, to make sure they work
                If _
                Not CheckSQLDatabaseOptions(linkConnection, databaseName,
                                            CheckSQLDbOptionsFlags.remoteAuthentication Or
                                            CheckSQLDbOptionsFlags.appRolePresent Or
                                            CheckSQLDbOptionsFlags.DbSingleTableQuerySetup, silentMode) Then

                    Return False
                End If


                If UseSqlDependency Then

                    ' Query notifications need an on-premises server, so Azure connections never
                    ' start them.
                    If Not _IsAzureConnection Then
                        ' enabling a connection to have a sql dependency requires the server to be on-premises https://learn.microsoft.com/en-us/dotnet/framework/data/adonet/sql/query-notifications-in-sql-server

                        ' Starts listening for Sql Change Notifications for the database. This is not required but allows one to use them. Make sure to use the same connection string everytime because it identifies
                        ' the same connection.

                        If Not _DependencyConnectionStrings.ContainsKey(sqlConnectionString) Then

                            Try

                                ' this will throw an exception if we don't have permissions to run the process on the database
                                ' (since we are using integrated security and service broker
                                ' needs to persist on the database and needs a high level of permissions
                                ' to execute SQL in another thread)

                                If SqlDependency.Start(sqlConnectionString) Then

                                    ' The string is recorded only when Start returns True, so each
                                    ' string is started at most once for the life of the
                                    ' dictionary.
                                    _DependencyConnectionStrings.TryAdd(sqlConnectionString, True)

                                End If

                            Catch sqlex As SqlException
                                ' Notification failures are reported but not rethrown. Opening
                                ' continues without change notifications.
                                ReportError(My.Resources.DirectoryStringResources.EnablingSqlNotificationsErrorText, sqlex, silentMode, False)
                            Catch ex As Exception

                                ReportError(String.Format(My.Resources.DirectoryStringResources.AttemptingStartSqlNotificationsErrorText, databaseName), ex, silentMode, False)

                            End Try

                        End If


                    End If

                End If

                ' check that we can request notifications
                If Not CanRequestNotifications() Then
                    ' the database cannot request notifications
                End If

                If createDB Then
                    ' leave time for database functions to commit before registering e.g. sys.fn_trace_gettable
                    Await Task.Delay(1000)
                End If


                Dim isOkay = Await ValidateDatabaseAsync(linkConnection, sqlConnectionString, silentMode)

                If Not isOkay Then

                    Return False

                End If

                ' Area id 201 is used in every registration below and in the events written later.
                ' These uses must stay in step. Registration runs only when the stored version is
                ' lower than DIRECTORY_APPAREA_VERSION.
                Dim dirVer = Await QueryRegisteredApplicationAreaVersionAsync(201, silentMode)

                If dirVer < DIRECTORY_APPAREA_VERSION Then
                    ' we need to register the appArea
                    Try
                        ' Each registration has its own Try, so a failure here is logged and does
                        ' not stop the event or permission registration.
                        Await RegisterApplicationAreaAsync(201, "User Security",
                                                           DIRECTORY_APPAREA_VERSION,
                                                           silentMode)

                    Catch ex As Exception

                        Dim msg As String = "Failed to register the 'Directory Area' in the Directory Database"
                        Append(msg, DEBUG_MODE, DebugIndent.None)
                    End Try


                    Try

                        Await RegisterApplicationEventInfosAsync(201, GetType(DirectoryDatabaseEventsEnum),
                                                                 silentMode)

                    Catch ex As Exception

                        Dim msg As String =
                        "Failed to register application events for the Directory in the Directory Database"
                        Append(msg, DEBUG_MODE, DebugIndent.None)
                    End Try

                    Try

                        Dim appPermsList = New List(Of ApplicationPermissionInfo)

                        ' One permission entry is built for each value of PermissionIdsEnum. A new
                        ' enum value is registered on the next version bump.
                        For Each permissionId As PermissionIdsEnum In System.Enum.GetValues(
                            GetType(PermissionIdsEnum))
                            appPermsList.Add(New ApplicationPermissionInfo(201, permissionId,
                                                                           EnumDescription(permissionId),
                                                                           EnumValueType(permissionId)))
                        Next

                        Await RegisterApplicationPermissionInfosAsync(appPermsList, silentMode)

                    Catch ex As Exception

                        Dim msg As String =
                        "Failed to register application events for the Directory in the Directory Database"
                        Append(msg, DEBUG_MODE, DebugIndent.None)
                    End Try

                End If


            End Using

            ' The catalog is set so that the last-accessed update targets this database rather
            ' than the server default.
            dbUseConnection.InitialCatalog = Me.DatabaseName

            Await Me.CheckDefaultDatabaseGroupsAsync(createDB, silentMode)

            If createDB AndAlso Not _IsAzureConnection Then

                ' add 'guest' user - we don't do this on Azure because we don't create a server-level login, just a user account in the database
                Await InsertGuestUserAsync(silentMode)

            End If


            ' set directories last accessed date and set current product Name
            Await SetDatabaseLastAccessedAsync(dbUseConnection.ConnectionString, 0, Date.UtcNow,
                                               _ProductInfo.ProductName, True)

            ' ContactReference is filled only when a user is still set at this point.
            Dim newEvent As EventItem = New EventItem(201, DirectoryDatabaseEventsEnum.DirectoryOpened) _
            With {.Status = DirectoryEventStatusEnum.Success,
                  .IsSystemEvent = True}

            If _CurrentUser IsNot Nothing Then
                newEvent.ContactReference = Me._CurrentUser.Reference
            End If

            Await AddEventAsync(newEvent)

            If isFirstRun Then

                ' we shouldn't get here unless we are trying to open the Directory DB for the first time (or an embedded directory database)
                Try
                    SaveProfile(silentMode)

                Catch ex As Exception
                    AppendException(___BRDebug.DebugMode, ex)
                End Try

            End If

            Me.ReadSettings(silentMode)


            Dim jsonProperties As New Dictionary(Of String, String) From {{
                                                                              "reason", "firstRun"
                                                                          }}

            ' We send statistics to the Directory site

            Me.SendDatabaseStatisticsAsync(jsonProperties, silentMode)

            ' _IsOpen and the DirectoryOpened event are reached only after every step above has
            ' completed. An exception skips both.
            okay = True

            _IsOpen = True

            RaiseEvent DirectoryOpened(Me, EventArgs.Empty)

        Catch ex As Exception
            ' The failure is logged, then rethrown to the caller.
            Dim msg As String = String.Format("Failed to open db : {0}", ex.Message)
            Append(msg, DEBUG_MODE, DebugIndent.None)
            okay = False
            Throw

        Finally

            ' This runs on every exit path, including the early Return False paths, so the trace
            ' stays balanced.
            ExitMethod2(DEBUG_MODE, "", THIS_METHOD)

        End Try


        Return okay

    End Function

End Class
