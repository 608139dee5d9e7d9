' Locates, describes, creates and upgrades SQL Server databases that carry a description table.
' Discovery lists the online user databases on a server, opens each one in parallel, reads its
' DescriptionV5 or legacy Description rows through ReadDatabaseDescriptions and keeps the matching
' ones, sorted by name. Creation checks existence against master, runs CREATE DATABASE and then a
' fixed series of ALTER DATABASE settings, reconnects to the new catalog and calls
' ValidateDatabase, which builds the DescriptionV5 and SettingsV5 tables when they are absent.
' Boolean overloads wrap the BooleanResult overloads with a wait cursor and a message box, and
' async twins mirror the lookups.
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Threading

Public Class Databases

    ''' <summary>
    ''' A shared constructor runs once, before the first use of any shared member, so debug
    ''' initialisation is in place before any of the methods below log through BRDebug.
    ''' </summary>
    Shared Sub New()
        BRDebug.InitDebug()
    End Sub

    ''' <summary>
    ''' Reads every row of the description table in the database the connection already points at,
    ''' turning each row into one DatabaseDescription. The optional transaction is passed to both
    ''' the table check and the SELECT, so it can be called inside an open transaction, as
    ''' ValidateDatabase does while upgrading.
    ''' </summary>
    Public Shared Function ReadDatabaseDescriptions(databaseConnection As SqlConnection, Optional transaction As SqlTransaction = Nothing, Optional silentMode As Boolean = False) As List(Of DatabaseDescription)
        ' A missing connection returns Nothing, not an empty list, so callers must test for
        ' Nothing before counting.
        If databaseConnection Is Nothing Then Return Nothing

        Dim returnList As New List(Of DatabaseDescription)

        Try

            Dim newFormat As Boolean

            ' DescriptionV5 is preferred: when both tables exist, the legacy Description table is
            ' ignored completely.
            If DatabaseMethods.CheckTableExists(databaseConnection, "DescriptionV5", transaction, silentMode) Then
                newFormat = True

            ElseIf DatabaseMethods.CheckTableExists(databaseConnection, "Description", transaction, silentMode) Then
                newFormat = False

            Else
                ' Neither table present means the database is not one of ours; Nothing is
                ' returned, which callers treat the same as a failed read.
                Return Nothing

            End If

            ' The table name is always one of two fixed literals, so the formatted SQL never
            ' contains outside text.
            Using command = New SqlCommand(String.Format("SELECT * FROM {0}", IIf(newFormat, "DescriptionV5", "Description")), databaseConnection, transaction)

                ' CommandTimeout is in seconds, so a single slow database gives up after 15
                ' seconds instead of blocking a parallel scan.
                command.CommandTimeout = 15

                Using reader = command.ExecuteReader

                    Do While reader.Read

                        Dim newDI = New DatabaseDescription
                        With newDI
                            ' Name and connection string come from the open connection rather than
                            ' from the row, so every entry read from one database carries the same
                            ' DBName and DBConnect.
                            .DBName = databaseConnection.Database
                            .DBConnect = databaseConnection.ConnectionString

                            ' SafeItem supplies the given default when the column is missing or
                            ' null, so a partial legacy schema still yields an entry, with type 0
                            ' in this case.
                            .DatabaseType = DatabaseMethods.SafeItem(reader, "Type", CType(0, DatabaseDescription.DatabaseTypeEnum))
                            ' The legacy table has no SubType column, so for legacy rows
                            ' DatabaseSubType keeps whatever value a new DatabaseDescription
                            ' starts with.
                            If newFormat Then .DatabaseSubType = DatabaseMethods.SafeItem(reader, "SubType", 0)

                            .Description = DatabaseMethods.SafeItem(reader, "Description", "")
                            .Version = DatabaseMethods.SafeItem(reader, "Version", CSng(0))

                            If newFormat Then
                                ' The V5 column is a real datetime, read directly; a null falls
                                ' back to Date.MinValue.
                                .LastAccessedDateTime = DatabaseMethods.SafeItem(reader, "LastAccessedDateUtc", Date.MinValue)
                            Else
                                ' Legacy rows store the date as text; TryParse uses the current
                                ' culture and leaves Date.MinValue when the text will not parse,
                                ' e.g. an empty string gives MinValue with no exception.
                                Date.TryParse(DatabaseMethods.SafeItem(reader, "LastAccessed", "").ToString, .LastAccessedDateTime)
                            End If

                            .LastAccessedSoftware = DatabaseMethods.SafeItem(reader, "LastAccessedSoftware", "")

                        End With
                        returnList.Add(newDI)

                    Loop

                End Using

            End Using

            ' A table that exists but has no rows returns an empty list, which is distinct from
            ' the Nothing returned for a missing table or an error.
            Return returnList

        Catch ex As Exception
            ' Any failure, including the timeout above, is swallowed and reported as Nothing, with
            ' nothing logged even when silentMode is False.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a single space-delimited text of key=value pairs for one description; a null
    ''' description gives an empty string.
    ''' </summary>
    Public Shared Function GetDatabaseDescriptionLegacySerialisation(description As DatabaseDescription) As String

        If description Is Nothing Then Return ""

        Const delimiter = " "
        Const fieldTerminator = "="

        With description
            Dim returnString = ""
            ' Keys are appended in a fixed order; SetDatabaseDescriptionLegacySerialisation finds
            ' each one by key, not by position, so the order is not relied on when reading back.
            returnString = ModGeneral.AddStringSection2(returnString, "DBConnect", .DBConnect, fieldTerminator, True, delimiter)
            returnString = ModGeneral.AddStringSection2(returnString, "DBName", .DBName, fieldTerminator, True, delimiter)
            returnString = ModGeneral.AddStringSection2(returnString, "Description", .Description, fieldTerminator, True, delimiter)
            ' Numbers are written culture-invariant, so a version such as 5.2 is never written as
            ' 5,2 on a machine that uses a comma for decimals, which Val would then misread.
            returnString = ModGeneral.AddStringSection2(returnString, "PSQDBType", ModGeneral.ToInvariantString(.DatabaseType), fieldTerminator, True, delimiter)
            returnString = ModGeneral.AddStringSection2(returnString, "PSQDBSubType", ModGeneral.ToInvariantString(.DatabaseSubType), fieldTerminator, True, delimiter)
            returnString = ModGeneral.AddStringSection2(returnString, "PSQVersion", ModGeneral.ToInvariantString(.Version), fieldTerminator, True, delimiter)
            ' The date is written as an XML dateTime converted to UTC; the reader below parses it
            ' back with Unspecified mode.
            returnString = ModGeneral.AddStringSection2(returnString, "LastAccessed", Xml.XmlConvert.ToString(.LastAccessedDateTime, Xml.XmlDateTimeSerializationMode.Utc), fieldTerminator, True, delimiter)
            returnString = ModGeneral.AddStringSection2(returnString, "LastAccessedSoftware", .LastAccessedSoftware, fieldTerminator, True, delimiter)

            Return returnString

        End With


    End Function

    ''' <summary>
    ''' Fills an existing description from text in the format produced by
    ''' GetDatabaseDescriptionLegacySerialisation. Returns False only when the description is null;
    ''' missing keys just produce empty or zero values.
    ''' </summary>
    Public Shared Function SetDatabaseDescriptionLegacySerialisation(description As DatabaseDescription, value As String) As Boolean

        If description Is Nothing Then Return False

        Const fieldTerminator = "="
        Const trim = " "

        With description
            ' Each field is looked up by its key with "=" as the terminator and surrounding spaces
            ' trimmed.
            .DBConnect = ModGeneral.GetStringSection2(value, "DBConnect", fieldTerminator, True, trim, True)
            .DBName = ModGeneral.GetStringSection2(value, "DBName", fieldTerminator, True, trim, True)
            .Description = ModGeneral.GetStringSection2(value, "Description", fieldTerminator, True, trim, True)
            ' Val reads the leading numeric part and gives 0 for non-numeric text, so a missing
            ' PSQDBType becomes type 0.
            .DatabaseType = Val(ModGeneral.GetStringSection2(value, "PSQDBType", fieldTerminator, True, trim, True))
            .DatabaseSubType = Val(ModGeneral.GetStringSection2(value, "PSQDBSubType", fieldTerminator, True, trim, True))

            Dim versionString = ModGeneral.GetStringSection2(value, "PSQVersion", fieldTerminator, True, trim, True)
            ' Only positive versions are kept: "5.2" gives 5.2, while "-1", "abc" or a missing key
            ' all give 0.
            If Val(versionString) > 0 Then
                .Version = CSng(Val(versionString))
            Else
                .Version = 0
            End If

            ' An empty or malformed date makes XmlConvert throw; the catch leaves
            ' LastAccessedDateTime at whatever the description held before this call, not a reset
            ' value.
            Try
                .LastAccessedDateTime = Xml.XmlConvert.ToDateTime(ModGeneral.GetStringSection2(value, "LastAccessed", fieldTerminator, True, trim, True), Xml.XmlDateTimeSerializationMode.Unspecified)
            Catch ex As Exception
                'do nothing - just leave at default value
            End Try

            .LastAccessedSoftware = ModGeneral.GetStringSection2(value, "LastAccessedSoftware", fieldTerminator, True, trim, True)

        End With

        ' True does not mean any key was found; an empty string still returns True after blanking
        ' the text fields.
        Return True

    End Function

    ''' <summary>
    ''' The True flag on Obsolete makes any call a compile error, so this body is never reached from
    ''' compiled callers.
    ''' </summary>
    <Obsolete("GetAllDatabases is obsolete, use ReadAllDatabaseDescriptions instead", True)>
    Public Shared Function GetAllDatabases(connectionString As String, databaseType As DatabaseDescription.DatabaseTypeEnum, Optional maximumNumberToFind As Integer = -1, Optional silentMode As Boolean = False) As List(Of DatabaseDescription)

        Return Nothing

    End Function

    ''' <summary>
    ''' Scans a server for databases whose description matches databaseType (or any type when Any is
    ''' given) and returns at most one description per database, sorted by DBName. Returns Nothing
    ''' when the connection string is empty, the server cannot be queried or no database matches; it
    ''' never returns an empty list.
    ''' </summary>
    Public Shared Function ReadAllDatabaseDescriptions(connectionString As String, databaseType As DatabaseDescription.DatabaseTypeEnum, Optional maximumNumberToFind As Integer = -1, Optional silentMode As Boolean = False) As List(Of DatabaseDescription)
        BRDebug.EnterMethod()

        If String.IsNullOrEmpty(connectionString) Then
            BRDebug.ExitMethod("No connectionString specified")
            Return Nothing
        End If

        'Check the connection string is OK
        If Right(connectionString, 1) <> ";" Then connectionString &= ";"
        ' Unless the caller chose a pooling setting, pooling is switched off so the many
        ' short-lived per-catalog connections opened by the scan are really closed rather than
        ' kept in the pool.
        If connectionString.IndexOf("pooling=", StringComparison.InvariantCultureIgnoreCase) < 0 Then connectionString &= "pooling=false;"

        Dim dbNames As New List(Of String)

        Try
            'open up the database using the specified connection string
            Using databaseConnection As New SqlConnection(connectionString)
                databaseConnection.Open()

                ' State 0 in sys.databases is ONLINE, so offline, restoring or recovering
                ' databases are never opened.
                Const Q = "SELECT [Name] from sys.databases WHERE  (state = 0)"
                ' When the Azure host name appears after the first character, the HAS_DBACCESS
                ' filter is left off; otherwise only databases the login can access are listed.
                Dim fullQuery As String = CStr(IIf(connectionString.IndexOf("database.windows.net", StringComparison.InvariantCultureIgnoreCase) > 0, Q, Q & " AND (HAS_DBACCESS(name) = 1)"))
                Using selectCommand = New SqlCommand(fullQuery, databaseConnection)

                    'Load up the list of database names from database regardless of if we recognise them or not
                    Using reader = selectCommand.ExecuteReader
                        Do While reader.Read
                            Dim dbName = DatabaseMethods.SafeItem(reader, "Name", "")
                            Select Case dbName.ToLower
                                ' System databases and report server catalogs are compared in
                                ' lower case, so any capitalisation of these names is skipped.
                                Case "master", "model", "msdb", "tempdb", "reportserver", "reportservertempdb"
                                    'do nothing
                                Case Else
                                    'only store if not a system_database and check it's not a replicated database (has $ in the title)
                                    If dbName.IndexOf("$"c) < 0 Then dbNames.Add(dbName)
                            End Select
                        Loop
                        ' The reader and connection are closed explicitly as well as by the Using
                        ' blocks; the names are collected first so no server connection stays open
                        ' during the parallel scan.
                        reader.Close()

                    End Using

                End Using

                databaseConnection.Close()
            End Using

        Catch ex As SqlException
            ' The connection string, including any credentials it holds, goes into the error
            ' report; silentMode decides whether the user sees it.
            BRDebug.ReportError($"opening a connection to the database server '{connectionString}'", ex, silentMode)
            BRDebug.ExitMethod("failed to open connection (sqlexception)")
            Return Nothing
        Catch ex As Exception
            BRDebug.ReportError($"opening a connection to the database server '{connectionString}'", ex, silentMode)
            BRDebug.ExitMethod("failed to open connection")
            Return Nothing
        End Try

        ' The bag collects results from parallel workers; every access below is additionally
        ' wrapped in SyncLock.
        Dim goodDatabases As New ConcurrentBag(Of DatabaseDescription)

        If dbNames.Count > 0 Then

            ' Each candidate database is opened on its own connection on a thread-pool thread;
            ' Parallel.ForEach returns only after all of them finish.
            Parallel.ForEach(dbNames,
                    Sub(dbName)
                        'now try each of the databases to see if they are usable
                        Try
                            'open up the database
                            Using databaseConnection = New SqlConnection(connectionString & "Initial Catalog=" & dbName & ";")
                                databaseConnection.Open()

                                'try to read the description
                                Dim entries As List(Of DatabaseDescription) = ReadDatabaseDescriptions(databaseConnection, , silentMode)
                                databaseConnection.Close()

                                If entries IsNot Nothing AndAlso entries.Count > 0 Then
                                    ' Only subtype 0 rows are considered, so the extra subtype
                                    ' rows of a V5 table never count as separate databases.
                                    For Each entry In (From d In entries Where d.DatabaseSubType = 0 Select d).ToList()
                                        'create a basic database item and store that to the list of found databases
                                        If databaseType = DatabaseDescription.DatabaseTypeEnum.Any OrElse entry.DatabaseType = databaseType Then
                                            ' The lock makes the count check and the add one step.
                                            ' With maximumNumberToFind = 2 and one entry already
                                            ' stored, two workers could otherwise both see Count =
                                            ' 1 and both add, giving 3; under the lock the second
                                            ' sees 2 and skips.
                                            SyncLock goodDatabases
                                                If maximumNumberToFind <= 0 Or goodDatabases.Count < maximumNumberToFind Then goodDatabases.Add(entry)
                                            End SyncLock
                                            ' Returning from the lambda after the first matching
                                            ' entry gives each database at most one result, even
                                            ' when the maximum is already reached and nothing was
                                            ' added.
                                            Return
                                        End If

                                    Next
                                End If

                            End Using
                        Catch ex As Exception
                            'do nothing - not intended to catch anything here
                        End Try

                    End Sub)

        End If

        ' The logged count is taken after all workers finish, so it is the final number found.
        BRDebug.ExitMethod("Success - found " & goodDatabases.Count.ToString)

        If goodDatabases.Count > 0 Then
            ' Results arrive in completion order, so they are sorted by DBName to give a stable
            ' order; a null entry sorts as an empty name.
            Return goodDatabases.ToList.OrderBy(Function(o) If(o Is Nothing, "", o.DBName)).ToList
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Creates the database on the connectionstring if it doesn't already exist
    ''' </summary>
    ''' <param name="connectionString">Connection to the server</param>
    ''' <param name="databaseName">The name of the database to create</param>
    ''' <param name="databaseType">The type of database to create</param>
    ''' <param name="silentMode">Run silently (without visual prompts)</param>
    ''' <returns>true is the database was created successfully</returns>
    Public Shared Function CreateDatabase(connectionString As String, databaseName As String,
                                          databaseType As DatabaseDescription.DatabaseTypeEnum,
                                          silentMode As Boolean) As Boolean

        ' Delegates with an empty description, which ValidateDatabase later replaces by its
        ' default text.
        Return CreateDatabase(connectionString, databaseName, databaseType, "", silentMode)

    End Function

    ''' <summary>
    ''' Creates the database on the connectionstring if it doesn't already exist
    ''' </summary>
    ''' <param name="connectionString">Connection to the server</param>
    ''' <param name="databaseName">The name of the database to create</param>
    ''' <param name="databaseType">The type of database to create</param>
    ''' <param name="silentMode">Run silently (without visual prompts)</param>
    ''' <returns>true is the database was created successfully</returns>
    Public Shared Function CreateDatabase(connectionString As String, databaseName As String,
                                          databaseType As DatabaseDescription.DatabaseTypeEnum,
                                          description As String,
                                          silentMode As Boolean) As Boolean

        ' The wait cursor exists only when not silent, and the Finally block below disposes it on
        ' every exit path.
        Dim wc As WaitCursor = Nothing
        If Not silentMode Then wc = New WaitCursor

        Try
            Dim result = CreateDatabase(connectionString, databaseName, databaseType, description)

            ' Nothing comes back only when the connection string is empty, which becomes False
            ' with no message shown.
            If result Is Nothing Then Return False

            If Not silentMode Then
                ' Comparing with "" is true only for a non-empty message, so success results never
                ' show a box.
                If result?.FailOrExceptionMessage > "" Then
                    ' The cursor override is switched off before the modal box so the wait cursor
                    ' is not applied while the message waits for the user.
                    If wc IsNot Nothing Then wc.DisableCursorOverride = True
                    System.Windows.MessageBox.Show($"{result.FailOrExceptionMessage()}",
                                    BRGeneral.GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
                End If
            End If

            Return result.Result
        Catch ex As Exception
            ' Exceptions from the message box or the work itself become False; the call never
            ' throws.
            Return False
        Finally
            If wc IsNot Nothing Then
                wc.Dispose()
                wc = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Creates the database on the connectionstring if it doesn't already exist
    ''' </summary>
    ''' <param name="connectionString">Connection to the server</param>
    ''' <param name="databaseName">The name of the database to create</param>
    ''' <param name="databaseType">The type of database to create</param>
    ''' <returns>true is the database was created successfully</returns>
    Public Shared Function CreateDatabase(connectionString As String, databaseName As String,
                                          databaseType As DatabaseDescription.DatabaseTypeEnum,
                                          description As String) As BooleanResult

        ' Does the actual creation and returns a BooleanResult whose message explains any failure.
        ' Returns Nothing when no connection string is given, and succeeds without running CREATE
        ' when the database already exists, going straight to validation.
        Const mode = DebugMode.Normal
        BRDebug.EnterMethod2(mode, $"DatabaseName: '{databaseName}', type: {databaseType}", NameOf(CreateDatabase), "D:\Developer\Repos\Common6\Common6\Databases\Databases.vb", 529)

        If String.IsNullOrEmpty(connectionString) Then
            BRDebug.ExitMethod("no connection string")
            Return Nothing
        End If

        ' Ensures the string ends with a semicolon so the catalog keyword can be appended for
        ' validation below.
        If Right(connectionString, 1) <> ";" Then connectionString &= ";"

        ' Here a match anywhere in the string counts, so an Azure server is rejected before any
        ' SQL is sent.
        If connectionString.IndexOf("database.windows.net", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            'this is in Azure - and therefore can't create the database
            BRDebug.ExitMethod2(mode, "SQL Connection String is in Azure", NameOf(CreateDatabase), "D:\Developer\Repos\Common6\Common6\Databases\Databases.vb", 538)
            Return New BooleanResult With {.FailMessage = $"The database '{databaseName}' cannot be created because the SQL Server instance is hosted in Microsoft Azure. You must manually create the database via Azure first."}
        End If

        'if the database doesn't exist, create it
        If Not CheckDatabaseExists(connectionString, databaseName, True) Then
            ' Closing brackets are doubled so the name stays one bracketed identifier: "a]b"
            ' becomes [a]]b].
            Dim quotedName = Replace(databaseName, "]", "]]")
            Try
                'go and create the database from the Master database
                Using databaseConnection As New SqlConnection(connectionString)
                    databaseConnection.Open()

                    ' Create database
                    Try
                        Using command = New SqlCommand($"CREATE DATABASE [{quotedName}]", databaseConnection)
                            ' A zero row count is treated as the database not having been created,
                            ' returned as a plain false result without a message.
                            If command.ExecuteNonQuery = 0 Then
                                BRDebug.ExitMethod("database was Not created (no Error)")
                                Return BooleanResult.FalseResult
                            End If
                        End Using
                    Catch ex As Exception
                        ' ReportError is run silently and its returned text becomes the result's
                        ' message, so the wrapper overload decides whether the user sees it.
                        Dim errorMessage = BRDebug.ReportError($"creating the database {databaseName} On server '{connectionString}'", ex, True)
                        BRDebug.ExitMethod("Failed to create database")
                        Return New BooleanResult(errorMessage, ex)
                    End Try

                    ' Set to Read committed snapshot
                    Try
                        ' Each setting below runs as its own statement; a failure stops the
                        ' sequence, but the database already created stays in place, and a later
                        ' call finds it existing and only validates it.
                        Using command = New SqlCommand($"ALTER DATABASE [{quotedName}] SET READ_COMMITTED_SNAPSHOT ON", databaseConnection)
                            command.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        Dim errorMessage = BRDebug.ReportError("SQL altering the database to set the Database Isolation Level", ex, True)
                        BRDebug.ExitMethod2(DebugMode.Normal, "Failed to ALTER the database to set the isolation level", NameOf(CreateDatabase), "D:\Developer\Repos\Common6\Common6\Databases\Databases.vb", 574)
                        Return New BooleanResult(errorMessage, ex)
                    End Try

                    ' Enable Broker
                    Try
                        ' WITH ROLLBACK IMMEDIATE rolls back other sessions' open transactions on
                        ' the database so the broker setting is not blocked by them.
                        Using command = New SqlCommand($"ALTER DATABASE [{quotedName}] SET ENABLE_BROKER WITH ROLLBACK IMMEDIATE", databaseConnection)
                            command.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        Dim errorMessage = BRDebug.ReportError("SQL altering the database to activate the SQL Broker", ex, True)
                        BRDebug.ExitMethod2(DebugMode.Normal, "Failed to ALTER the database to ENABLE BROKER", NameOf(CreateDatabase), "D:\Developer\Repos\Common6\Common6\Databases\Databases.vb", 587)
                        Return New BooleanResult(errorMessage, ex)
                    End Try

                    'set the auto close off
                    Try
                        ' AUTO_CLOSE OFF keeps the database open between connections; NO_WAIT
                        ' makes the statement fail at once rather than wait if it cannot complete
                        ' immediately.
                        Using command = New SqlCommand($"ALTER DATABASE [{quotedName}] SET AUTO_CLOSE OFF WITH NO_WAIT ", databaseConnection)
                            command.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        Dim errorMessage = BRDebug.ReportError("SQL altering the database to disable auto-close", ex, True)
                        BRDebug.ExitMethod2(DebugMode.Normal, "Failed to ALTER the database to SET AUTO_CLOSE OFF WITH NO_WAIT ", NameOf(CreateDatabase), "D:\Developer\Repos\Common6\Common6\Databases\Databases.vb", 600)
                        Return New BooleanResult(errorMessage, ex)
                    End Try

                    databaseConnection.Close()
                End Using

            Catch ex As Exception
                ' This outer handler catches a failure to open the server connection, since each
                ' statement above has its own handler.
                Dim errorMessage = BRDebug.ReportError($"opening a connection to the database server '{connectionString}'", ex, True)
                BRDebug.ExitMethod("Failed to connect to server")
                Return New BooleanResult(errorMessage, ex)
            End Try
        End If

        'open up the database using the specified connection string
        Try
            ' The validation connection names the new catalog, so the description and settings
            ' tables are created inside it rather than on the server default.
            Using databaseConnection As New SqlConnection(connectionString & ";Initial Catalog=" & databaseName & ";")
                databaseConnection.Open()

                ' Passing the description as a String selects the BooleanResult overload of
                ' ValidateDatabase, so its failure message is returned to the caller unchanged.
                Dim validateResult = ValidateDatabase(databaseConnection, databaseType, description)

                If Not CommonMethods.IsSuccess(validateResult) Then
                    BRDebug.ExitMethod("Failed to validate")
                    Return validateResult
                End If

                databaseConnection.Close()
            End Using

            BRDebug.ExitMethod("Success")
            Return BooleanResult.TrueResult
        Catch ex As Exception
            Dim errorMessage = BRDebug.ReportError($"opening a connection to the database to validate it's structure'{connectionString}'", ex, True)
            BRDebug.ExitMethod("Failed to connect to DB to validate structure")
            Return New BooleanResult(errorMessage, ex)
        End Try

    End Function

    ''' <summary>
    ''' Checks the database exists on the server
    ''' </summary>
    ''' <param name="serverConnectionString">Connection to the SERVER (do not include the Initial catalog)</param>
    ''' <param name="databaseName">The database to check for</param>
    ''' <param name="silentMode">Run silently (without visual prompts)</param>
    ''' <returns>TRUE if database exists or FALSE if not</returns>
    ''' <remarks>This function never creates the database, it only checks if the database exists on the server or not</remarks>
    Public Shared Function CheckDatabaseExists(serverConnectionString As String, databaseName As String, silentMode As Boolean) As Boolean
        ' Counts rows in master's sysdatabases with the given name; a count above zero means the
        ' database exists.
        BRDebug.EnterMethod($"ConnectionString:'{serverConnectionString}', DatabaseName='{databaseName}'")

        ' The catalog is forced to master, where the system view is always available, whichever
        ' database the caller's string names.
        Dim connectionString = serverConnectionString & ";Initial Catalog=master"

        ' The name is passed as a parameter, so names containing quotes or brackets need no
        ' escaping here.
        Const GetDbIdIfExistsSql = "SELECT COUNT(dbid) FROM MASTER.DBO.SYSDATABASES WHERE [Name]=@DatabaseName"

        Dim result = False

        ' Open connection
        ' Check database exists
        Dim wc As WaitCursor = Nothing
        If Not silentMode Then wc = New WaitCursor

        Try
            Using databaseConnection As New SqlConnection(connectionString)
                databaseConnection.Open()

                Using dbIdFinder = New SqlCommand(GetDbIdIfExistsSql, databaseConnection)
                    dbIdFinder.Parameters.Add("@DatabaseName", SqlDbType.NVarChar).Value = databaseName
                    ' ExecuteScalar returns an Object holding the count, compared late-bound with
                    ' 0; exactly one match gives True.
                    result = dbIdFinder.ExecuteScalar > 0
                End Using
            End Using
            BRDebug.ExitMethod("Result:" & result)

            ' The wait cursor is disposed on the success path here and on the error path below,
            ' since there is no Finally block.
            If wc IsNot Nothing Then
                wc.Dispose()
                wc = Nothing
            End If
            Return result
        Catch ex As Exception
            ' The cursor override is dropped before ReportError so any message shown when not
            ' silent appears with the normal cursor.
            If wc IsNot Nothing Then wc.DisableCursorOverride = True
            BRDebug.ReportError($"checking to see of the database '{databaseName}' exists via connection '{serverConnectionString}'", ex, silentMode)
            BRDebug.ExitMethod("Failed")
            If wc IsNot Nothing Then wc.Dispose()
            ' Any error returns False, so an unreachable server looks the same as a missing
            ' database to the caller.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the database (or creates parts of it if not defined in the specified version)
    ''' </summary>
    ''' <param name="databaseConnection">connection to the database</param>
    ''' <param name="databaseType">The type of database being created</param>
    ''' <param name="silentMode">run silently (without visual prompts)</param>
    ''' <returns>True if the validation succeeded</returns>
    Public Shared Function ValidateDatabase(databaseConnection As SqlConnection, databaseType As DatabaseDescription.DatabaseTypeEnum, silentMode As Boolean) As Boolean
        ' Delegates with an empty description, which is replaced by the default text if a
        ' description row has to be inserted.
        Return ValidateDatabase(databaseConnection, databaseType, "", silentMode)
    End Function

    ''' <summary>
    ''' Validates the database (or creates parts of it if not defined in the specified version)
    ''' </summary>
    ''' <param name="databaseConnection">connection to the database</param>
    ''' <param name="databaseType">The type of database being created</param>
    ''' <param name="silentMode">run silently (without visual prompts)</param>
    ''' <param name="newDescription">The description for the database to write to the Databases table (if it doesn't already exist)</param>
    ''' <returns>True if the validation succeeded</returns>
    Public Shared Function ValidateDatabase(databaseConnection As SqlConnection, databaseType As DatabaseDescription.DatabaseTypeEnum, newDescription As String, silentMode As Boolean) As Boolean

        ' Wraps the BooleanResult overload: shows its message when not silent and turns a null
        ' result or any exception into False.
        Dim wc As WaitCursor = Nothing
        If Not silentMode Then wc = New WaitCursor

        Try
            Dim result = ValidateDatabase(databaseConnection, databaseType, newDescription)

            ' The inner overload never returns Nothing in the shown code, but a null result is
            ' still mapped to False.
            If result Is Nothing Then Return False

            If Not silentMode Then
                If result?.FailOrExceptionMessage > "" Then
                    System.Windows.MessageBox.Show($"{result.FailOrExceptionMessage()}",
                                    BRGeneral.GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
                End If
            End If

            Return result.Result
        Catch ex As Exception
            Return False
        Finally
            If wc IsNot Nothing Then
                wc.Dispose()
                wc = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Validates the database (or creates parts of it if not defined in the specified version)
    ''' </summary>
    ''' <param name="databaseConnection">connection to the database</param>
    ''' <param name="databaseType">The type of database being created</param>
    ''' <param name="newDescription">The description for the database to write to the Databases table (if it doesn't already exist)</param>
    ''' <returns>True if the validation succeeded</returns>
    Public Shared Function ValidateDatabase(databaseConnection As SqlConnection, databaseType As DatabaseDescription.DatabaseTypeEnum, newDescription As String) As BooleanResult

        If databaseConnection Is Nothing Then Return New BooleanResult With {.FailMessage = "No database connection specified"}

        ' Isolation-level resets bracket each stage, here, between the two table stages and before
        ' returning.
        DatabaseMethods.ResetIsolationLevel(databaseConnection)

        'this shouldn't really happen, but for some reason we might be getting a database with no description table
        If Not DatabaseMethods.CheckTableExists(databaseConnection, "DescriptionV5", Nothing, True) Then

            ' This is our first time accessing this database. See if there are any legacy tables.
            Dim descriptions As List(Of DatabaseDescription) = ReadDatabaseDescriptions(databaseConnection, , True)

            Try
                ' The table creation and the row inserts share one transaction, so a failed copy
                ' leaves no half-filled DescriptionV5 behind.
                Using transaction As SqlTransaction = databaseConnection.BeginTransaction
                    Try
                        'Upgrade our tables from an older version
                        Dim tableSql = "CREATE TABLE [dbo].[DescriptionV5](
	                                                        [Type] [int] NOT NULL,
	                                                        [SubType] [int] NOT NULL,
	                                                        [Description] [nvarchar](200) NOT NULL,
	                                                        [Version] [real] NOT NULL,
	                                                        [LastAccessedDateUtc] [datetime] NULL,
	                                                        [LastAccessedSoftware] [nvarchar](200) NULL,
                                                         CONSTRAINT [PK_DescriptionV5] PRIMARY KEY CLUSTERED 
                                                        (
	                                                        [Type] ASC,
	                                                        [SubType] ASC
                                                        )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]
                                                        ) ON [PRIMARY]"

                        Using command = New SqlCommand(tableSql, databaseConnection, transaction)
                            command.ExecuteNonQuery()
                        End Using

                        'we may have read the description in from a legacy reading earlier
                        If DatabaseMethods.CheckTableExists(databaseConnection, "Description", transaction, True) Then

                            ' Each legacy row is copied with its own parameterised insert.
                            For Each description In descriptions
                                Using comm = New SqlCommand("INSERT INTO DescriptionV5 ([Type],[SubType],[Description],[Version],[LastAccessedDateUtc],[LastAccessedSoftware]) " &
                                                                 " VALUES (@Type,@SubType,@Description,@Version,@LastAccessedDateUtc,@LastAccessedSoftware)",
                                                                 databaseConnection, transaction)
                                    With comm.Parameters
                                        .Add("@Type", SqlDbType.Int).Value = description.DatabaseType
                                        .Add("@SubType", SqlDbType.Int).Value = description.DatabaseSubType
                                        .Add("@Description", SqlDbType.NVarChar).Value = description.Description
                                        .Add("@Version", SqlDbType.Real).Value = description.Version
                                        ' Legacy dates that are missing or unparsable arrive as
                                        ' Date.MinValue; anything on or before 1 January 1970 is
                                        ' replaced with the current UTC time, so MinValue is
                                        ' stored as now.
                                        If description.LastAccessedDateTime <= #1/1/1970# Then description.LastAccessedDateTime = Date.UtcNow
                                        ' ToUniversalTime treats a Local or Unspecified value as
                                        ' local time, so a parsed legacy date is shifted to UTC
                                        ' before storage.
                                        .Add("@LastAccessedDateUtc", SqlDbType.DateTime).Value = description.LastAccessedDateTime.ToUniversalTime
                                        .Add("@LastAccessedSoftware", SqlDbType.NVarChar).Value = description.LastAccessedSoftware
                                        comm.ExecuteNonQuery()
                                    End With

                                End Using
                            Next

                        Else
                            ' The default description applies only to a database with no legacy
                            ' table at all.
                            If String.IsNullOrEmpty(newDescription) Then newDescription = "My station's database"
                            ' Insert current station and version
                            Using comm = New SqlCommand("INSERT INTO DescriptionV5 ([Type],[SubType],[Description],[Version],[LastAccessedDateUtc],[LastAccessedSoftware])  VALUES (@Type,@SubType,@Description,@Version,@LastAccessedDateUtc,@LastAccessedSoftware)", databaseConnection, transaction)
                                With comm.Parameters
                                    ' The single new row stores the requested type with subtype 0
                                    ' and version 0, and leaves the access date and software null
                                    ' until something records an access.
                                    .Add("@Type", SqlDbType.Int).Value = databaseType
                                    .Add("@SubType", SqlDbType.Int).Value = 0
                                    .Add("@Description", SqlDbType.NVarChar).Value = newDescription
                                    .Add("@Version", SqlDbType.Real).Value = 0
                                    .Add("@LastAccessedDateUtc", SqlDbType.Date).Value = DBNull.Value
                                    .Add("@LastAccessedSoftware", SqlDbType.NVarChar).Value = DBNull.Value
                                    comm.ExecuteNonQuery()
                                End With
                            End Using
                        End If

                        ' Commit happens only after every insert succeeds.
                        transaction.Commit()


                    Catch ex As Exception
                        Dim errorMessage = BRDebug.ReportError($"creating the Description table for the database '{databaseConnection.ConnectionString}'", ex, True)
                        ' The rollback undoes the table creation too, so the next call sees
                        ' DescriptionV5 missing and tries the whole upgrade again.
                        transaction.Rollback()
                        Return New BooleanResult(errorMessage, ex)
                    End Try

                End Using

            Catch ex As Exception
                ' Errors outside the inner handler, such as failing to begin the transaction, are
                ' logged and the method carries on to the settings table rather than returning.
                BRDebug.ReportError("checking the database connection to read in older style description information ", ex, True)
            End Try

        End If

        DatabaseMethods.ResetIsolationLevel(databaseConnection)

        ' SettingsV5 is checked separately, so a database that already has DescriptionV5 but no
        ' settings table still gets one.
        If Not DatabaseMethods.CheckTableExists(databaseConnection, "SettingsV5", Nothing, True) Then
            Try

                'Upgrade our tables from an older version
                Dim tableSql = "CREATE TABLE [dbo].[SettingsV5](
	                                                    [Item] [nvarchar](250) NOT NULL,
	                                                    [Value] [nvarchar](MAX) NULL,
                                                     CONSTRAINT [PK_SettingsV5] PRIMARY KEY CLUSTERED 
                                                    (
	                                                    [Item] ASC
                                                    )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]
                                                    ) ON [PRIMARY]"


                ' This table is created without a transaction; it is a single statement with
                ' nothing else to undo if it fails.
                Using command = New SqlCommand(tableSql, databaseConnection)
                    command.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                Dim errorMessage = BRDebug.ReportError($"creating the SettingsV5 table for the connection '{databaseConnection.ConnectionString}'", ex, True)
                ' A failure here is returned even though DescriptionV5 may already have been
                ' committed; a later call finds DescriptionV5 present and only retries this table.
                Return New BooleanResult(errorMessage, ex)
            End Try

        End If

        DatabaseMethods.ResetIsolationLevel(databaseConnection)

        Return BooleanResult.TrueResult

    End Function

    ''' <summary>
    ''' Async twin of CheckDatabaseExists with the same query, result and error handling; only the
    ''' open and the scalar query are awaited.
    ''' </summary>
    Public Shared Async Function CheckDatabaseExistsAsync(serverConnectionString As String, databaseName As String, silentMode As Boolean) As Task(Of Boolean)
        BRDebug.EnterMethod($"ConnectionString:'{serverConnectionString}', DatabaseName='{databaseName}'")

        Dim connectionString = serverConnectionString & ";Initial Catalog=master"

        Const GetDbIdIfExistsSql = "SELECT COUNT(dbid) FROM MASTER.DBO.SYSDATABASES WHERE [Name]=@DatabaseName"

        Dim result = False

        ' Open connection
        ' Check database exists
        Dim wc As WaitCursor = Nothing
        If Not silentMode Then wc = New WaitCursor

        Try
            Using databaseConnection As New SqlConnection(connectionString)
                ' The connection opens without a cancellation token, so once started this check
                ' runs to completion.
                Await databaseConnection.OpenAsync

                Using dbIdFinder = New SqlCommand(GetDbIdIfExistsSql, databaseConnection)
                    dbIdFinder.Parameters.Add("@DatabaseName", SqlDbType.NVarChar).Value = databaseName
                    ' The awaited scalar is compared late-bound with 0, exactly as in the
                    ' synchronous version.
                    result = Await dbIdFinder.ExecuteScalarAsync > 0
                End Using
            End Using
            BRDebug.ExitMethod("Result:" & result)

            If wc IsNot Nothing Then
                wc.Dispose()
                wc = Nothing
            End If
            Return result
        Catch ex As Exception
            If wc IsNot Nothing Then wc.DisableCursorOverride = True
            BRDebug.ReportError($"checking to see of the database '{databaseName}' exists via connection '{serverConnectionString}'", ex, silentMode)
            BRDebug.ExitMethod("Failed")
            If wc IsNot Nothing Then wc.Dispose()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Async twin of ReadDatabaseDescriptions: the same table choice, column mapping and
    ''' Nothing-on-failure rules, with the reader opened and advanced asynchronously.
    ''' </summary>
    Public Shared Async Function ReadDatabaseDescriptionsAsync(databaseConnection As SqlConnection, Optional transaction As SqlTransaction = Nothing, Optional silentMode As Boolean = False) As Task(Of List(Of DatabaseDescription))
        If databaseConnection Is Nothing Then Return Nothing

        Dim returnList As New List(Of DatabaseDescription)

        Try

            Dim newFormat As Boolean

            ' The table checks here stay synchronous; only the reader itself is awaited.
            If DatabaseMethods.CheckTableExists(databaseConnection, "DescriptionV5", transaction, silentMode) Then
                newFormat = True

            ElseIf DatabaseMethods.CheckTableExists(databaseConnection, "Description", transaction, silentMode) Then
                newFormat = False

            Else
                Return Nothing

            End If

            Using command = New SqlCommand(String.Format("SELECT * FROM {0}", IIf(newFormat, "DescriptionV5", "Description")), databaseConnection, transaction)

                command.CommandTimeout = 15

                ' No cancellation token reaches this method, so a read runs until it finishes or
                ' the 15 second command timeout ends it.
                Using reader = Await command.ExecuteReaderAsync

                    Do While Await reader.ReadAsync

                        Dim newDI = New DatabaseDescription
                        With newDI
                            .DBName = databaseConnection.Database
                            .DBConnect = databaseConnection.ConnectionString

                            .DatabaseType = DatabaseMethods.SafeItem(reader, "Type", CType(0, DatabaseDescription.DatabaseTypeEnum))
                            If newFormat Then .DatabaseSubType = DatabaseMethods.SafeItem(reader, "SubType", 0)

                            .Description = DatabaseMethods.SafeItem(reader, "Description", "")
                            .Version = DatabaseMethods.SafeItem(reader, "Version", CSng(0))

                            If newFormat Then
                                .LastAccessedDateTime = DatabaseMethods.SafeItem(reader, "LastAccessedDateUtc", Date.MinValue)
                            Else
                                Date.TryParse(DatabaseMethods.SafeItem(reader, "LastAccessed", "").ToString, .LastAccessedDateTime)
                            End If

                            .LastAccessedSoftware = DatabaseMethods.SafeItem(reader, "LastAccessedSoftware", "")

                        End With
                        returnList.Add(newDI)

                    Loop

                End Using

            End Using

            Return returnList

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Async twin of ReadAllDatabaseDescriptions with the same filters, limit, sort and
    ''' Nothing-when-none rules. The cancellation token is honoured while listing names and when
    ''' each catalog is opened; a cancellation during listing returns Nothing.
    ''' </summary>
    Public Shared Async Function ReadAllDatabaseDescriptionsAsync(connectionString As String, databaseType As DatabaseDescription.DatabaseTypeEnum, ct As CancellationToken, Optional maximumNumberToFind As Integer = -1, Optional silentMode As Boolean = False) As Task(Of List(Of DatabaseDescription))
        BRDebug.EnterMethod()

        If String.IsNullOrEmpty(connectionString) Then
            BRDebug.ExitMethod("No connectionString specified")
            Return Nothing
        End If

        'Check the connection string is OK
        If Right(connectionString, 1) <> ";" Then connectionString &= ";"
        ' Pooling is switched off as in the synchronous scan, unless the caller set it.
        If connectionString.IndexOf("pooling=", StringComparison.InvariantCultureIgnoreCase) < 0 Then connectionString &= "pooling=false;"

        Dim dbNames As New List(Of String)

        Try
            'open up the database using the specified connection string
            Using databaseConnection As New SqlConnection(connectionString)
                ' Cancelling while connecting ends the scan before any database is examined.
                Await databaseConnection.OpenAsync(ct)

                Const Q = "SELECT [Name] from sys.databases WHERE  (state = 0)"
                Dim fullQuery As String = CStr(IIf(connectionString.IndexOf("database.windows.net", StringComparison.InvariantCultureIgnoreCase) > 0, Q, Q & " AND (HAS_DBACCESS(name) = 1)"))
                Using selectCommand = New SqlCommand(fullQuery, databaseConnection)

                    'Load up the list of database names from database regardless of if we recognise them or not
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(selectCommand, ct, 5, 250)
                        Do While Await reader.ReadAsync(ct)
                            Dim dbName = DatabaseMethods.SafeItem(reader, "Name", "")
                            Select Case dbName.ToLower
                                Case "master", "model", "msdb", "tempdb", "reportserver", "reportservertempdb"
                                    'do nothing
                                Case Else
                                    'only store if not a system_database and check it's not a replicated database (has $ in the title)
                                    If dbName.IndexOf("$"c) < 0 Then dbNames.Add(dbName)
                            End Select
                        Loop
                        reader.Close()

                    End Using

                End Using

                databaseConnection.Close()
            End Using

        Catch ex As TaskCanceledException
            ' Cancellation during listing returns Nothing with no error report, unlike the SQL and
            ' general failures below.
            BRDebug.ExitMethod("cancelled by cancellationToken")
            Return Nothing
        Catch ex As SqlException
            BRDebug.ReportError($"opening a connection to the database server '{connectionString}'", ex, silentMode)
            BRDebug.ExitMethod("failed to open connection (sqlexception)")
            Return Nothing
        Catch ex As Exception
            BRDebug.ReportError($"opening a connection to the database server '{connectionString}'", ex, silentMode)
            BRDebug.ExitMethod("failed to open connection")
            Return Nothing
        End Try

        ' As in the synchronous scan, the bag is also guarded by SyncLock for the count-then-add
        ' step.
        Dim goodDatabases As New ConcurrentBag(Of DatabaseDescription)

        Dim tasks As New List(Of Task)

        If dbNames.Count > 0 Then

            For Each dbName In dbNames
                ' One task per database; Task.Run unwraps the async lambda, so WhenAll below waits
                ' for each database's work to finish, not just for it to start.
                tasks.Add(Task.Run(
                          Async Function()

                              'now try each of the databases to see if they are usable
                              Try
                                  'open up the database
                                  Using databaseConnection = New SqlConnection(connectionString & "Initial Catalog=" & dbName & ";")
                                      ' The token is checked here, so cancelling after the tasks
                                      ' start stops any that have not yet opened their connection.
                                      Await databaseConnection.OpenAsync(ct)

                                      'try to read the description
                                      Dim entries As List(Of DatabaseDescription) = Await ReadDatabaseDescriptionsAsync(databaseConnection, , silentMode)
                                      databaseConnection.Close()

                                      If entries IsNot Nothing AndAlso entries.Count > 0 Then
                                          For Each entry In (From d In entries Where d.DatabaseSubType = 0 Select d).ToList()
                                              'create a basic database item and store that to the list of found databases
                                              If databaseType = DatabaseDescription.DatabaseTypeEnum.Any OrElse entry.DatabaseType = databaseType Then
                                                  ' SyncLock is allowed here because nothing inside
                                                  ' the lock is awaited; it keeps the count check and
                                                  ' add together, as in the synchronous scan.
                                                  SyncLock goodDatabases
                                                      If maximumNumberToFind <= 0 Or goodDatabases.Count < maximumNumberToFind Then goodDatabases.Add(entry)
                                                  End SyncLock
                                                  ' Returning ends this task after its first match, so
                                                  ' each database contributes at most one entry.
                                                  Return
                                              End If

                                          Next
                                      End If

                                  End Using
                              Catch ex As TaskCanceledException
                                  'do nothing
                              Catch ex As Exception
                                  'do nothing - not intended to catch anything here
                              End Try

                          End Function))
            Next
        End If

        Try
            ' Errors from WhenAll are ignored, so whatever was collected before a cancellation is
            ' still sorted and returned.
            Await Task.WhenAll(tasks)
        Catch ex As TaskCanceledException
            'do nothing
        Catch ex As Exception
            'do nothing
        End Try

        BRDebug.ExitMethod("Success - found " & goodDatabases.Count.ToString)

        If goodDatabases.Count > 0 Then
            ' Results are sorted by DBName because task completion order varies from run to run.
            Return goodDatabases.ToList.OrderBy(Function(o) If(o Is Nothing, "", o.DBName)).ToList
        End If

        Return Nothing
    End Function

End Class
