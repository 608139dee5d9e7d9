Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Transactions
Imports System.Windows.Media
Imports Microsoft.Win32

Public Module DatabaseMethods

    ''' <summary>
    ''' With the default 5 retries, a command that keeps deadlocking sleeps at most 5 × 250 = 1250
    ''' ms before its error is rethrown.
    ''' </summary>
    Private Const RETRY_INTERVAL_MS As Integer = 250 ' Interval before retrying a database command, in milliseconds.

    ''' <summary>
    ''' Flags used by CheckSQLDatabaseOptions
    ''' </summary>
    ''' <remarks>Requires 'snapshot' to be turned on AFTER 'broker' as Broker seems to turn off 'snapshot'</remarks>
    <Flags>
    Public Enum CheckSQLDbOptionsFlags
        ''' <summary>
        ''' The values are distinct powers of two, so they can be combined with Or and each tested
        ''' on its own with And.
        ''' </summary>
        HasValidOwner = 1
        ReadCommittedSnapshotIsOn = 2
        BrokerIsEnabled = 4
        SetAutoCloseToOff = 8
        remoteAuthentication = 16
        appRolePresent = 32
        DbSingleTableQuerySetup = 64
    End Enum

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal reader As SqlDataReader, ByVal colField As String, ByVal defaultValue As Object) As Object
        ' Any failure, including a column name the reader does not have, returns defaultValue. A
        ' NULL value does too.
        Try
            Dim result = reader.Item(colField)
            If result IsNot DBNull.Value Then Return result
            Return defaultValue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal reader As DbDataReader, ByVal colField As String, ByVal defaultValue As String) As String
        Try
            Dim result = reader.Item(colField)
            ' The value is converted to String implicitly. A value that cannot convert ends in the
            ' catch and gives defaultValue.
            If result IsNot DBNull.Value Then Return result
            Return defaultValue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(Of T As Structure)(ByVal reader As DbDataReader, ByVal colField As String, ByVal defaultValue As T) As T
        ' Converts by text for the types that need it. A missing column, a NULL value or a failed
        ' conversion all give defaultValue.
        Try
            Dim result = reader.Item(colField)
            If result IsNot DBNull.Value Then
                If GetType(T).IsEnum Then
                    Dim resultValue As T = Nothing
                    ' TryParse accepts either a member name or a number, and it accepts numbers
                    ' that match no defined member. Text matching neither gives defaultValue.
                    If [Enum].TryParse(result.ToString(), resultValue) Then
                        Return resultValue
                    End If
                    Return defaultValue
                ElseIf GetType(T) Is GetType(TimeSpan) Then
                    ' The text must be in TimeSpan's standard form, for example "01:30:00" for 90
                    ' minutes.
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.ToString()), T)
                ElseIf GetType(T) Is GetType(System.Windows.Size) Then
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(result.ToString()), T)
                ElseIf GetType(T) Is GetType(System.Windows.Media.Color) Then
                    ' Accepts colour names and hex text such as "#FF0000". The converter returns
                    ' Object, which is converted back to Color on return.
                    Return System.Windows.Media.ColorConverter.ConvertFromString(result)
                ElseIf GetType(T) Is GetType(Guid) Then
                    If result Is Nothing Then Return defaultValue
                    Dim guidText = result.ToString
                    ' Braces are stripped so that a Guid stored with or without them parses the
                    ' same way.
                    guidText = guidText.Replace("{", "")
                    guidText = guidText.Replace("}", "")
                    Return TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(guidText)
                Else
                    ' Any other value type is returned as stored. A stored type that does not
                    ' convert to T ends in the catch and gives defaultValue.
                    Return result
                End If
            End If
            Return defaultValue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Reads the column as T, or gives T's default (Nothing, 0, False, Date.MinValue) when the
    ''' column is missing, NULL or does not convert. An enum reads from its number or its name.
    ''' </summary>
    <Extension()>
    Public Function SafeItem(Of T)(ByVal reader As DbDataReader, ByVal colField As String) As T
        Try
            Dim result = reader.Item(colField)
            If result Is DBNull.Value OrElse result Is Nothing Then Return Nothing
            If TypeOf result Is T Then Return DirectCast(result, T)
            If GetType(T).IsEnum Then Return DirectCast([Enum].Parse(GetType(T), result.ToString()), T)
            Return DirectCast(Convert.ChangeType(result, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A SqlDataReader with a String or value-type default matches both the Object overload above
    ''' and the DbDataReader ones; these take it and hand it to the DbDataReader ones.
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal reader As SqlDataReader, ByVal colField As String, ByVal defaultValue As String) As String
        Return SafeItem(DirectCast(reader, DbDataReader), colField, defaultValue)
    End Function
    ''' <summary>
    ''' Serves String as well as the value types. IComparable keeps a DBNull, array or Object
    ''' default on the Object overload, and sends Color and Size to the DbDataReader one.
    ''' </summary>
    <Extension()>
    Public Function SafeItem(Of T As IComparable)(ByVal reader As SqlDataReader, ByVal colField As String, ByVal defaultValue As T) As T
        If GetType(T).IsValueType Then
            ' The DbDataReader overload's rules, reached through its generic definition as its
            ' Structure constraint can't be named here.
            Dim valueTypeRead = New Func(Of DbDataReader, String, Integer, Integer)(AddressOf SafeItem(Of Integer)).Method.GetGenericMethodDefinition().MakeGenericMethod(GetType(T))
            Return DirectCast(valueTypeRead.Invoke(Nothing, New Object() {reader, colField, defaultValue}), T)
        End If
        ' A reference type is the value converted to T; a missing column, NULL or a value that
        ' won't convert gives defaultValue.
        Try
            Dim result = reader.Item(colField)
            If result IsNot DBNull.Value Then Return result
            Return defaultValue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function
    <Extension()>
    Public Function SafeItem(ByVal reader As SqlDataReader, ByVal colField As String) As Object
        Return SafeItem(reader, colField, CObj(Nothing))
    End Function

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal reader As SqlDataReader, ByVal colField As Integer, ByVal defaultValue As Object) As Object
        ' Unlike the name-based overloads there is no Try here, so an index outside the reader's
        ' columns throws to the caller.
        Dim result = reader.Item(colField)
        If result IsNot DBNull.Value Then Return result
        Return defaultValue
    End Function

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal reader As OleDbDataReader, ByVal colField As String, ByVal defaultValue As Object) As Object
        Try
            Dim result = reader.Item(colField)
            If result IsNot DBNull.Value Then Return result
            Return defaultValue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' Safely reads the item, returning default if not there
    ''' Works with any type of data
    ''' </summary>
    <Extension()>
    Public Function SafeItem(ByVal dataRow As DataRow, ByVal colField As String, ByVal defaultValue As Object) As Object
        ' No Try here either: a column name missing from the row throws to the caller. Only NULL
        ' maps to defaultValue.
        Dim result = dataRow.Item(colField)
        If result IsNot DBNull.Value Then Return result
        Return defaultValue
    End Function

    ''' <summary>
    ''' Takes a connection string and removes dataType info that may have been added by Visual Studio
    ''' </summary>
    ''' <param name="connectionString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SanitiseConnectionString(ByVal connectionString As String) As String
        ' Null or blank input gives "" rather than Nothing.
        If String.IsNullOrWhiteSpace(connectionString) Then
            Return ""
        End If
        ' Keys are matched by prefix on the raw segment, so a segment starting with a space, such
        ' as " Provider=x", is kept. Empty segments are dropped, and every kept segment ends with
        ' ';'. For example, "Provider=SQLOLEDB;Data Source=.;Initial Catalog=Db1" gives "Data
        ' Source=.;". Because Initial Catalog is removed, the result names no database.
        Dim br = connectionString.Split(";")
        Dim result As String = ""
        For i As Integer = 0 To br.Count - 1
            If Not br(i) = "" AndAlso
               Not br(i).StartsWith("Provider", StringComparison.OrdinalIgnoreCase) AndAlso
               Not br(i).StartsWith("DataTypeCompatibility", StringComparison.OrdinalIgnoreCase) AndAlso
               Not br(i).StartsWith("Initial Catalog", StringComparison.OrdinalIgnoreCase) Then
                result &= br(i) & ";"
            End If
        Next i
        Return result
    End Function

    ''' <summary>
    ''' Returns true of the table exists
    ''' </summary>
    ''' <param name="tableName">name of the table</param>
    ''' <param name="transaction">Optional transaction if checking a temp table </param>
    ''' <returns></returns>
    Function CheckTableExists(ByVal databaseConnection As SqlConnection, ByVal tableName As String, ByVal Optional transaction As SqlTransaction = Nothing, ByVal Optional silentMode As Boolean = False) As Boolean
        ' Nothing returned from a Boolean function is False.
        If databaseConnection Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(tableName) Then Return False
        Try
            ' Counts only user tables ('U') in the connection's current database. The name is
            ' matched without a schema prefix, using the database collation.
            Dim commandText As String = "SELECT count(name) from sys.tables WHERE NAME=@TableName AND TYPE = 'U'"
            ' A connection with a pending local transaction rejects commands whose Transaction is
            ' not set, so pass the transaction when one is open.
            Using newCommand As New SqlCommand(commandText, databaseConnection, transaction)
                newCommand.Parameters.Add("@TableName", SqlDbType.NVarChar).Value = tableName
                Dim result As Object = newCommand.ExecuteScalar
                Return (result > 0)
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("checking to see if the table '{0}' exists in the database connection {1} ", tableName, databaseConnection.ConnectionString), ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads all table names matching 'nameLike' (if supplied) from the Database (nameLike should contain wildcards)
    ''' </summary>
    Public Function ReadAllTables(ByVal databaseConnection As SqlConnection, ByVal nameLike As String, ByVal silentMode As Boolean) As List(Of String)
        ' Returns Nothing for a missing connection or any error, and an empty list when no table
        ' matches, so callers must tell the two apart.
        If databaseConnection Is Nothing Then Return Nothing
        Try
            Dim commandText = "SELECT name from sys.tables WHERE TYPE = 'U'"
            ' nameLike is a LIKE pattern, so "Messages%" matches MessagesV5, and a name without
            ' wildcards matches only itself. A blank pattern lists every user table.
            If Not String.IsNullOrWhiteSpace(nameLike) Then commandText &= " AND  [NAME] LIKE @nameLike"
            Using newCommand As New SqlCommand(commandText, databaseConnection)
                If Not String.IsNullOrWhiteSpace(nameLike) Then newCommand.Parameters.Add("@nameLike", SqlDbType.NVarChar).Value = nameLike
                Dim result As New List(Of String)
                Using reader = newCommand.ExecuteReader
                    While reader.Read
                        result.Add(SafeItem(CType(reader, DbDataReader), "Name", ""))
                    End While
                    Return result
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format("reading table names {0} from the database connection {1} ", If(nameLike, ""), databaseConnection.ConnectionString), ex, silentMode, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Retries on deadlock (1205) and on an InvalidOperationException with that HResult. Any other
    ''' error is logged and rethrown at once. With the default retryCount of 5 the command is tried
    ''' up to six times: the sixth failure takes retryCount to -1 and is rethrown after 5 × 250 ms =
    ''' 1.25 s of sleeps. A retryCount of 0 means a single try. SQL Server rolls back the deadlock
    ''' victim's whole transaction, so a retry reruns only this one command.
    ''' </summary>
    Public Function ExecuteNonQueryRetry(ByVal command As SqlCommand, Optional ByVal retryCount As Integer = 5, Optional retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Integer
        Do
            Try
                Return command.ExecuteNonQuery()
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with deadlock exception, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                ' Throw here rethrows the original exception with its stack trace.
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As SqlException ' Some other SQL error?
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with SQL exception {ex.Message}"
                ___BRDebug.Append(message)
                Throw ' rethrow immediately 
            Catch ex As InvalidOperationException When ex.HResult = -2146233079
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with user cancelled error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with exception {ex.Message}"
                ___BRDebug.Append(message)
                Throw
            End Try
        Loop While retryCount >= 0
        ' Ran out of retry attempts
        Return -1
    End Function

    ''' <summary>
    ''' Uses the same counting as ExecuteNonQueryRetry, but only deadlocks are retried, and other
    ''' errors are rethrown without logging.
    ''' </summary>
    Public Function ExecuteScalarRetry(ByVal command As SqlCommand, Optional ByVal retryCount As Integer = 5, Optional retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Object
        Do
            Try
                Return command.ExecuteScalar()
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteScalarRetry ('{command.CommandText}') Failed with deadlock error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Throw
            End Try
        Loop While retryCount >= 0
        Return -1
    End Function

    ''' <summary>
    ''' Retries deadlocks and the InvalidOperationException case with the same counting. The caller
    ''' owns the returned reader and must dispose it.
    ''' </summary>
    Public Function ExecuteReaderRetry(ByVal command As SqlCommand, Optional retryCount As Integer = 5, Optional ByVal retryIntervalMs As Integer = RETRY_INTERVAL_MS) As SqlDataReader
        Do
            Try
                Return command.ExecuteReader()
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with deadlock error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As InvalidOperationException When ex.HResult = -2146233079
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with user cancelled error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Throw
            End Try
        Loop While retryCount >= 0
        Return Nothing
    End Function

    ''' <summary>
    ''' For deadlocks, the wait between tries is the Task.Delay after the Try block, which does not
    ''' block the thread. The InvalidOperationException case sleeps first and then also waits there.
    ''' </summary>
    <Extension()>
    Public Async Function ExecuteNonQueryRetryAsync(ByVal command As SqlCommand, Optional ByVal retryCount As Integer = 5, Optional ByVal retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Task(Of Integer)
        Do
            Try
                Return Await command.ExecuteNonQueryAsync()
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with deadlock exception, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
            Catch ex As SqlException ' Some other SQL error?
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with SQL exception {ex.Message}"
                ___BRDebug.Append(message)
                Throw ' rethrow immediately 
            Catch ex As InvalidOperationException When ex.HResult = -2146233079
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with user cancelled error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Dim message = $"Command.ExecuteNonQuery ('{command.CommandText}') Failed with exception {ex.Message}"
                ___BRDebug.Append(message)
                Throw
            End Try
            ' Reached only after a retried failure, because success returns and every other error
            ' throws.
            Await Task.Delay(retryIntervalMs)
        Loop While retryCount >= 0
        ' Ran out of retry attempts
        Return -1
    End Function

    ''' <summary>
    ''' Also retries the InvalidOperationException case. Its waits use Thread.Sleep, which blocks
    ''' the calling thread between tries.
    ''' </summary>
    <Extension()>
    Public Async Function ExecuteScalarRetryAsync(ByVal command As SqlCommand, Optional ByVal retryCount As Integer = 5, Optional ByVal retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Task(Of Object)
        Do
            Try
                Return Await command.ExecuteScalarAsync()
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteScalarRetryAsync ('{command.CommandText}') Failed with deadlock error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As InvalidOperationException When ex.HResult = -2146233079
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with user cancelled error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Throw
            End Try
        Loop While retryCount >= 0
        Return -1
    End Function

    <Extension()>
    Public Async Function ExecuteReaderRetryAsync(ByVal command As SqlCommand, Optional ByVal retryCount As Integer = 5, Optional ByVal retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Task(Of SqlDataReader)
        ' Passing Nothing calls the overload below with no cancellation token.
        Return Await ExecuteReaderRetryAsync(command, Nothing, retryCount, retryIntervalMs)
    End Function

    <Extension()>
    Public Async Function ExecuteReaderRetryAsync(ByVal command As SqlCommand, ByVal cancellationToken As Threading.CancellationToken?, Optional ByVal retryCount As Integer = 5, Optional ByVal retryIntervalMs As Integer = RETRY_INTERVAL_MS) As Task(Of SqlDataReader)
        Do
            Try
                ' When the token is Nothing, the overload without a token is used.
                If cancellationToken.HasValue Then
                    Return Await command.ExecuteReaderAsync(cancellationToken.Value)
                End If
                Return Await command.ExecuteReaderAsync()
            Catch ex As TaskCanceledException
                ' Cancellation is rethrown before the other handlers, so a cancelled read is never
                ' retried.
                Throw
            Catch ex As SqlException When ex.Number = 1205 ' Error is a deadlock
                Dim message = $"Command.ExecuteReaderRetryAsync ('{command.CommandText}') Failed with deadlock error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As InvalidOperationException When ex.HResult = -2146233079
                Dim message = $"Command.ExecuteReaderRetry ('{command.CommandText}') Failed with user cancelled error, retrycount={retryCount.ToString}"
                ___BRDebug.Append(message)
                retryCount -= 1
                If retryCount < 0 Then Throw
                Threading.Thread.Sleep(retryIntervalMs)
            Catch ex As Exception
                Throw
            End Try
        Loop While retryCount >= 0
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits a script into batches on lines that hold only GO, an optional count and an optional
    ''' "--" comment, ignoring case. The count is discarded, so "GO 3" still runs the batch once. A
    ''' line such as "GOTO x" or "GO;" is not a separator. The result is lazy, so each enumeration
    ''' splits the script again.
    ''' </summary>
    Function SplitSqlStatements(ByVal sqlScript As String) As IEnumerable(Of String)
        ' Because the pattern has a capture group, Regex.Split also returns what it captured. A
        ' bare GO yields an empty string, which the filter below drops. A trailing "--" comment
        ' stays as an item of its own.
        Dim statements = Regex.Split(
            sqlScript,
            "^\s*GO\s*\d*\s*($|\-\-.*$)",
            RegexOptions.Multiline Or
            RegexOptions.IgnorePatternWhitespace Or
            RegexOptions.IgnoreCase)

        ' Blank pieces are dropped, and only spaces, CR and LF are trimmed from the ends; tabs
        ' stay. For example, "CREATE TABLE A (X INT)" CRLF "GO" CRLF "SELECT 1" gives "CREATE
        ' TABLE A (X INT)" and "SELECT 1".
        Return statements _
            .Where(Function(x) Not String.IsNullOrWhiteSpace(x)) _
            .Select(Function(x) x.Trim(" "c, ControlChars.Cr, ControlChars.Lf))
    End Function
    ''' <summary>
    ''' Runs each batch in turn on the open connection. It returns False at the first batch whose
    ''' error is not one of the skipped numbers, and batches already run are not undone here.
    ''' Skipping 2714, 1913, 3701 and 1505 lets a script that creates or drops objects run again
    ''' against a database it has already changed.
    ''' </summary>
    Public Function ExecuteSQLScript(ByVal cn As SqlConnection, ByVal sqlScript As String, ByVal silentMode As Boolean) As Boolean
        Dim statements = SplitSqlStatements(sqlScript)
        For Each statement In statements
            Dim message = $"Executing SQL Script '{statement}'"
            ___BRDebug.Append(message)
            Try
                Using cmd = New SqlCommand(statement, cn)
                    Try
                        ' Errors 2714, 1913, 3701 and 1505 are swallowed without logging, and the
                        ' loop moves on to the next batch.
                        Dim result = cmd.ExecuteNonQuery()
                    Catch ex As SqlException When ex.Number = 2714 ' "There is already an object called 'xxxx' in the database."
                    Catch ex As SqlException When ex.Number = 1913 ' "The operation failed because an index or statistics with name 'xxxxxx' already exists on table 'xxxxxxx'."
                    Catch ex As SqlException When ex.Number = 3701 ' Cannot drop the index 'MessagesV5.messagetimeindex', because it does not exist or you do not have permission.
                    Catch ex As SqlException When ex.Number = 1505 ' Duplicate index 'MessagesV5_MessageAlertIndex' already exists.
                    Catch ex As SqlException ' Some other SQL error?
                        ___BRDebug.ReportError($"executing the the SQL script '{statement}'", ex, silentMode)
                        Return False
                    Catch ex As Exception
                        ___BRDebug.ReportError($"executing the the SQL script '{statement}'", ex, silentMode, False)
                        Return False
                    End Try
                End Using
            Catch ex As Exception
                ___BRDebug.ReportError($"creating a SQL Comand to execute the script '{statement}'", ex, silentMode, False)
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadSettingFromDataTable(Of T As Structure)(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As T) As T
        ' Reads the column named "Value".
        Return ReadSettingFromDataTable(dataTable, itemName, defaultValue, "Value")
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadSettingFromDataTable(Of T As Structure)(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As T, ByVal fieldName As String) As T
        If dataTable Is Nothing Then Return defaultValue
        If String.IsNullOrWhiteSpace(itemName) Then Return defaultValue
        Try
            ' Single quotes are doubled to suit the filter syntax, so O'Brien filters as
            ' [Item]='O''Brien'. If several rows share the same Item, the first one returned wins.
            Dim settings As DataRow() = dataTable.Select("[Item]='" & itemName.Replace("'", "''") & "'")
            If settings Is Nothing OrElse settings.Count = 0 Then Return defaultValue
            ' Each branch converts the stored text. Any failure is caught below and gives
            ' defaultValue.
            If GetType(T).IsEnum Then
                Dim result As T = Nothing
                If [Enum].TryParse(SafeItem(settings(0), fieldName, defaultValue), result) Then
                    Return result
                End If
                Return defaultValue
            ElseIf GetType(T) Is GetType(TimeSpan) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(SafeItem(settings(0), fieldName, defaultValue)), T)
            ElseIf GetType(T) Is GetType(System.Windows.Size) Then
                Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(SafeItem(settings(0), fieldName, defaultValue)), T)
            ElseIf GetType(T) Is GetType(System.Windows.Media.Color) Then
                Return System.Windows.Media.ColorConverter.ConvertFromString(SafeItem(settings(0), fieldName, defaultValue))
            ElseIf GetType(T) Is GetType(Guid) Then
                Return TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(SafeItem(settings(0), fieldName, defaultValue))
            Else
                Return SafeItem(settings(0), fieldName, defaultValue)
            End If
        Catch ex As Exception
            ' reset to default for this variable
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadNumericSettingFromDataTable(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As Double) As Double
        Return ReadNumericSettingFromDataTable(dataTable, itemName, defaultValue, "Value")
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadNumericSettingFromDataTable(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As Double, ByVal fieldName As String) As Double
        If dataTable Is Nothing Then Return defaultValue
        If String.IsNullOrWhiteSpace(itemName) Then Return defaultValue
        Try
            Dim settings As DataRow() = dataTable.Select("[Item]='" & itemName.Replace("'", "''") & "'")
            If settings Is Nothing OrElse settings.Count = 0 Then Return defaultValue
            ' Parsed with the invariant culture, so "0.5" reads as 0.5 under any locale. This
            ' matches the way WriteNumericSettingToDatabase writes numbers.
            Return Double.Parse(SafeItem(settings(0), fieldName, defaultValue), Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            ' reset to default for this variable
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadSettingFromDataTable(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As String) As String
        Return ReadSettingFromDataTable(dataTable, itemName, defaultValue, "Value")
    End Function

    ''' <summary>
    ''' returns the requested data field from the data table for the specified setting
    ''' </summary>
    ''' <param name="dataTable">Table to read from</param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadSettingFromDataTable(ByVal dataTable As DataTable, ByVal itemName As String, ByVal defaultValue As String, ByVal fieldName As String) As String
        ' A null table, an empty or null item name, or any error gives "", not defaultValue. Only
        ' a missing row or a NULL field gives defaultValue.
        If dataTable Is Nothing Then Return ""
        ' In VB, "=" treats Nothing as equal to "", so a null name also returns here.
        If itemName = "" Then Return ""
        Try
            Dim settings As DataRow() = dataTable.Select("[Item]='" & itemName.Replace("'", "''") & "'")
            If settings Is Nothing OrElse settings.Count = 0 Then Return defaultValue
            Return SafeItem(settings(0), fieldName, defaultValue)
        Catch ex As Exception
            ' reset to default for this variable
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' returns the requested data field from the Database Settings table for the specified item
    ''' </summary>
    ''' <param name="connection"></param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if the setting table or relevant setting is not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadSettingFromDatabase(Of T As Structure)(ByVal connection As SqlConnection, ByVal itemName As String, ByVal defaultValue As T, Optional ByVal useLegacySettings As Boolean = False) As T
        ' Every failure, including a missing table, returns defaultValue without any report.
        If connection Is Nothing Then Return defaultValue
        If itemName = "" Then Return defaultValue
        Try
            ' The table name comes from one of two fixed literals, and the item is passed as a
            ' parameter.
            Using newCommand As New SqlCommand("SELECT [Value] FROM [" & If(useLegacySettings, "Settings", "SettingsV5") & "] WHERE [Item]=@Item", connection)
                newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                If GetType(T).IsEnum Then
                    ' ExecuteScalar returns Nothing when no row matches, and that gives
                    ' defaultValue.
                    Dim value = newCommand.ExecuteScalar
                    If value Is Nothing Then Return defaultValue
                    Dim result As T = Nothing
                    If [Enum].TryParse(value, result) Then
                        Return result
                    End If
                    Return defaultValue
                ElseIf GetType(T) Is GetType(TimeSpan) Then
                    Dim value = newCommand.ExecuteScalar
                    If value Is Nothing Then Return defaultValue
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(value), T)
                ElseIf GetType(T) Is GetType(System.Windows.Size) Then
                    Dim value = newCommand.ExecuteScalar
                    If value Is Nothing Then Return defaultValue
                    Return DirectCast(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(value), T)
                ElseIf GetType(T) Is GetType(System.Windows.Media.Color) Then
                    Dim value = newCommand.ExecuteScalar
                    If value Is Nothing Then Return defaultValue
                    Return System.Windows.Media.ColorConverter.ConvertFromString(value)
                Else
                    Dim value = newCommand.ExecuteScalar
                    If value Is Nothing Then Return defaultValue
                    Return value
                End If
            End Using
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' returns the requested data field from the Database Settings table for the specified item
    ''' </summary>
    ''' <param name="connection"></param>
    ''' <param name="itemName">item to match</param>
    ''' <param name="defaultValue">default value to supply if the setting table or relevant setting is not in the table</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <seealso cref="WriteSetting(Of T)(System.Data.DataTable, string, T, T, Boolean, string)"/>
    Public Function ReadSettingFromDatabase(ByVal connection As SqlConnection, ByVal itemName As String, ByVal defaultValue As String, Optional ByVal useLegacySettings As Boolean = False) As String
        If connection Is Nothing Then Return ""
        ' Missing input or an error gives "". defaultValue is returned only when no row matches.
        If itemName = "" Then Return ""
        Try
            Using newCommand As New SqlCommand("SELECT [Value] FROM [" & If(useLegacySettings, "Settings", "SettingsV5") & "] WHERE [Item]=@Item", connection)
                newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                Dim result As String = newCommand.ExecuteScalar
                If result Is Nothing Then Return defaultValue
                Return result
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Marked as an error, so any call to this method fails to compile.
    ''' </summary>
    <Obsolete("Deprecated due to returning wrong type, use ReadNumericSettingResultFromDatabase instead.", True)>
    Public Function ReadNumericSettingFromDatabase(ByVal connection As SqlConnection, ByVal itemName As String, ByVal defaultValue As Double, Optional ByVal useLegacySettings As Boolean = False) As String
        Return ReadNumericSettingResultFromDatabase(connection, itemName, defaultValue, useLegacySettings)?.Result
    End Function

    ''' <summary>
    ''' Returns a DoubleResult instead of throwing. Missing input gives 0 with a message, a missing
    ''' row gives defaultValue, and any failure gives the exception plus its report text, logged
    ''' silently.
    ''' </summary>
    Public Function ReadNumericSettingResultFromDatabase(ByVal connection As SqlConnection, ByVal itemName As String, ByVal defaultValue As Double, Optional ByVal useLegacySettings As Boolean = False) As DoubleResult
        If connection Is Nothing Then Return New DoubleResult(0, "No DB connection supplied")
        If itemName = "" Then Return New DoubleResult(0, "No ItemName supplied")

        Try
            Using newCommand As New SqlCommand("SELECT [Value] FROM [" & If(useLegacySettings, "Settings", "SettingsV5") & "] WHERE [Item]=@Item", connection)
                newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                Dim value As String = newCommand.ExecuteScalar
                If value Is Nothing Then Return New DoubleResult(defaultValue)
                ' Invariant culture again, so text such as "abc" fails here and the exception
                ' result is returned.
                Return New DoubleResult(Double.Parse(value, Globalization.CultureInfo.InvariantCulture))
            End Using
        Catch ex As Exception
            Dim result = ___BRDebug.ReportError(Nothing, $"reading the setting {itemName} from the database", ex, True, False)
            Return New DoubleResult(ex) With {.FailMessage = result}
        End Try
    End Function

    ''' <summary>
    ''' Writes the specified setting to the Database Setting table
    ''' </summary>
    ''' <param name="connection">Connection to write to</param>
    ''' <param name="itemName">the ItemName to write as</param>
    ''' <param name="itemValue">the item value to write</param>
    ''' <param name="defaultValue">the default value</param>
    ''' <param name="silentMode">indicates report errors silently via a beep, or throw error and stop </param>
    ''' <remarks></remarks>
    Public Function WriteSettingToDatabase(Of T As Structure)(ByVal connection As SqlConnection, ByVal itemName As String, ByVal itemValue As T, ByVal defaultValue As T, ByVal Optional silentMode As Boolean = False) As Boolean
        Dim message = $"Itemname:'{itemName}',ItemValue:'{itemValue}',Default:'{defaultValue}'"
        ___BRDebug.EnterMethod(message)
        If connection Is Nothing Then
            message = "No Connection Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        If itemName = "" Then
            message = "No ItemName Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        ' A value equal to the default deletes the row instead of storing it. The table then holds
        ' only non-default values, and readers fall back to their own default. Writer and reader
        ' must agree on that default, or a removed value reads back differently.
        If itemValue.Equals(defaultValue) Then
            message = "Set to Default, so removing value"
            ___BRDebug.Append(message)
            Using deleteCommand As New SqlCommand("DELETE FROM [SettingsV5] WHERE [Item]=@Item", connection)
                deleteCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                Try
                    deleteCommand.ExecuteNonQuery()
                    message = "Success"
                    ___BRDebug.ExitMethod(message)
                    Return True
                Catch ex As Exception
                    ' A failed delete is always reported silently, whatever silentMode says.
                    ___BRDebug.ReportError($"failed to remove setting {itemName} from database", ex, True)
                    message = "Failed to remove default"
                    ___BRDebug.ExitMethod(message)
                    Return False
                End Try
            End Using
        End If
        ' UPDATE runs first, and the INSERT runs only when it changed no row.
        Using newCommand As New SqlCommand("UPDATE [SettingsV5] SET [Value]=@Value WHERE [Item]=@Item", connection)
            newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
            ' ToString follows the current culture for numbers and dates. Enums are stored as
            ' their member name, which the readers parse back.
            newCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue.ToString

            Try
                Dim rowsChanged As Integer = newCommand.ExecuteNonQuery
                If rowsChanged = 0 Then
                    ' Row wasn't there to update, so insert
                    message = "No UPDATE, so INSERTing"
                    ___BRDebug.Append(message)
                    Using insertCommand As New SqlCommand("INSERT INTO [SettingsV5] ([Item],[Value]) VALUES(@Item,@value)", connection)

                        insertCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                        insertCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue.ToString

                        ' ExecuteNonQuery returns the rows affected, so the log reads, for
                        ' example, "1 INSERTed".
                        message = insertCommand.ExecuteNonQuery & " INSERTed"
                        ___BRDebug.Append(message)
                    End Using
                Else
                    message = "Value UPDATEd"
                    ___BRDebug.Append(message)
                End If
                ___BRDebug.ExitMethod()
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError("writing a setting to the Database '" & itemName, ex, silentMode)
                message = "failed to write setting"
                ___BRDebug.ExitMethod(message)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes the specified setting to the Database Setting table
    ''' </summary>
    ''' <param name="connection"></param>
    ''' <param name="itemName">the ItemName to write as</param>
    ''' <param name="itemValue">the item value to write</param>
    ''' <param name="defaultValue">the default value</param>
    ''' <param name="silentMode">indicates report errors silently via a beep, or throw error and stop </param>
    ''' <remarks></remarks>
    Public Function WriteSettingToDatabase(ByVal connection As SqlConnection, ByVal itemName As String, ByVal itemValue As String, ByVal defaultValue As String, ByVal Optional silentMode As Boolean = False) As Boolean
        Dim message = $"Itemname:'{itemName}',ItemValue:'{itemValue}',Default:'{defaultValue}'"
        ___BRDebug.EnterMethod(message)
        If connection Is Nothing Then
            message = "No Connection Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        If itemName = "" Then
            message = "No ItemName Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        ' Because "=" treats Nothing as "", writing Nothing when the default is "" deletes the
        ' row.
        If itemValue = defaultValue Then
            message = "Set to Default, so removing value"
            ___BRDebug.Append(message)
            Using deleteCommand As New SqlCommand("DELETE FROM [SettingsV5] WHERE [Item]=@Item", connection)
                deleteCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                Try
                    deleteCommand.ExecuteNonQuery()
                    message = "Success"
                    ___BRDebug.ExitMethod(message)
                    Return True
                Catch ex As Exception
                    ___BRDebug.ReportError($"failed to remove setting {itemName} from database", ex, True)
                    message = "Failed to remove default"
                    ___BRDebug.ExitMethod(message)
                    Return False
                End Try
            End Using
        End If
        Using newCommand As New SqlCommand("UPDATE [SettingsV5] SET [Value]=@Value WHERE [Item]=@Item", connection)
            newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
            newCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue

            Try
                Dim rowsChanged As Integer = newCommand.ExecuteNonQuery
                If rowsChanged = 0 Then
                    ' Row wasn't there to update, so insert
                    message = "No UPDATE, so INSERTing"
                    ___BRDebug.Append(message)
                    Using insertCommand As New SqlCommand("INSERT INTO [SettingsV5] ([Item],[Value]) VALUES(@Item,@value)", connection)
                        insertCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                        insertCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue
                        message = insertCommand.ExecuteNonQuery & " INSERTed"
                        ___BRDebug.Append(message)
                    End Using
                Else
                    message = "Value UPDATEd"
                    ___BRDebug.Append(message)
                End If
                ___BRDebug.ExitMethod()
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError("writing a setting to the Database '" & itemName, ex, silentMode)
                message = "failed to write setting"
                ___BRDebug.ExitMethod(message)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes the specified setting to the Database numeric Setting table
    ''' </summary>
    ''' <param name="connection"></param>
    ''' <param name="itemName">the ItemName to write as</param>
    ''' <param name="itemValue">the item value to write</param>
    ''' <param name="defaultValue">the default value</param>
    ''' <param name="silentMode">indicates report errors silently via a beep, or throw error and stop </param>
    ''' <remarks></remarks>
    Public Function WriteNumericSettingToDatabase(ByVal connection As SqlConnection, ByVal itemName As String, ByVal itemValue As Double, ByVal defaultValue As Double, ByVal Optional silentMode As Boolean = False) As Boolean
        Dim message = $"Itemname:'{itemName}',ItemValue:'{itemValue}',Default:'{defaultValue}'"
        ___BRDebug.EnterMethod(message)
        If connection Is Nothing Then
            message = "No Connection Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        If itemName = "" Then
            message = "No ItemName Specified"
            ___BRDebug.ExitMethod(message)
            Return False
        End If
        ' Double.Equals is exact, so 0.1 + 0.2 does not equal a default of 0.3, and the value is
        ' stored rather than deleted.
        If itemValue.Equals(defaultValue) Then
            message = "Set to Default, so removing value"
            ___BRDebug.Append(message)
            Using deleteCommand As New SqlCommand("DELETE FROM [SettingsV5] WHERE [Item]=@Item", connection)
                deleteCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                Try
                    deleteCommand.ExecuteNonQuery()
                    message = "Success"
                    ___BRDebug.ExitMethod(message)
                    Return True
                Catch ex As Exception
                    ___BRDebug.ReportError($"failed to remove setting {itemName} from database", ex, True, False)
                    message = "Failed to remove default"
                    ___BRDebug.ExitMethod(message)
                    Return False
                End Try
            End Using
        End If
        Using newCommand As New SqlCommand("UPDATE [SettingsV5] SET [Value]=@Value WHERE [Item]=@Item", connection)
            newCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
            ' The invariant culture stores 1.5 as "1.5" on every machine, which is the form the
            ' numeric readers parse.
            newCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue.ToString(Globalization.CultureInfo.InvariantCulture)

            Try
                Dim rowsChanged As Integer = newCommand.ExecuteNonQuery
                If rowsChanged = 0 Then
                    ' Row wasn't there to update, so insert
                    message = "No UPDATE, so INSERTing"
                    ___BRDebug.Append(message)
                    Using insertCommand As New SqlCommand("INSERT INTO [SettingsV5] ([Item],[Value]) VALUES(@Item,@value)", connection)
                        insertCommand.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                        insertCommand.Parameters.Add("@Value", SqlDbType.NVarChar).Value = itemValue.ToString(Globalization.CultureInfo.InvariantCulture)

                        message = insertCommand.ExecuteNonQuery & " INSERTed"
                        ___BRDebug.Append(message)
                    End Using
                Else
                    message = "Value UPDATEd"
                    ___BRDebug.Append(message)
                End If
                ___BRDebug.ExitMethod()
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError("writing a setting to the Database '" & itemName, ex, silentMode, False)
                message = "failed to write setting"
                ___BRDebug.ExitMethod(message)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes the requested Setting to the Settings table in the database
    ''' </summary>
    ''' <param name="databaseConnection"></param>
    ''' <param name="subType">Subtype of the setting to change</param>
    ''' <param name="version">Version number to set for the specified database</param>
    ''' <param name="silentMode">indicates report errors silently via a beep, or throw error and stop </param>
    ''' <remarks></remarks>
    ''' <seealso cref="DatabaseDescription.DatabaseTypeEnum"/>
    Public Function SetDatabaseVersion(ByVal databaseConnection As SqlConnection, ByVal dbType As DatabaseDescription.DatabaseTypeEnum, ByVal subType As Integer, ByVal version As Single, ByVal silentMode As Boolean) As Boolean
        If databaseConnection Is Nothing Then Return False
        Try
            ' With DatabaseTypeEnum.Any, the UPDATE matches the sub type across every database
            ' type.
            Dim commandText = "UPDATE DescriptionV5 SET [Version]=@Version WHERE [SubType]=@SubType" & If(dbType <> DatabaseDescription.DatabaseTypeEnum.Any, " AND [Type]=@DBType ", "")
            Using newCommand As New SqlCommand(commandText, databaseConnection)
                With newCommand.Parameters
                    If dbType <> DatabaseDescription.DatabaseTypeEnum.Any Then .Add("@DBType", SqlDbType.Int).Value = dbType
                    .Add("@SubType", SqlDbType.Int).Value = subType
                    ' Real holds a Single, so the version is kept at single precision.
                    .Add("@Version", SqlDbType.Real).Value = version
                End With
                ' if no rows were changed, then we need to INSERT
                If newCommand.ExecuteNonQuery > 0 Then Return True

                ' OK, no record there, so insert
                Using insertCommand As New SqlCommand("INSERT INTO DescriptionV5 ([Type],[SubType],[Description],[Version],[LastAccessedDateUtc],[LastAccessedSoftware]) " _
                                                   & " VALUES (@Type,@SubType,@Description,@Version,@LastAccessedDateUtc,@LastAccessedSoftware)", databaseConnection)
                    ' Reached only when the UPDATE matched no row. The new row stores dbType as
                    ' given, and its description is the enum's description followed by "
                    ' Database". Both last-accessed columns are left NULL.
                    With insertCommand.Parameters
                        .Add("@Type", SqlDbType.Int).Value = dbType   ' update this with version of Database structure
                        .Add("@SubType", SqlDbType.Int).Value = subType
                        .Add("@Description", SqlDbType.NVarChar).Value = EnumFunctions.EnumDescription(dbType) & " Database"
                        .Add("@Version", SqlDbType.Real).Value = version
                        .Add("@LastAccessedDateUtc", SqlDbType.Date).Value = DBNull.Value
                        .Add("@LastAccessedSoftware", SqlDbType.NVarChar).Value = DBNull.Value

                    End With
                    Return (insertCommand.ExecuteNonQuery > 0)
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError($"updating the Database Version number {version} (sub type {subType}) for the connection '{databaseConnection.ConnectionString}'", ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a new transaction scope with the requested isolation level and the maximum timeout
    ''' </summary>
    Public Function CreateTransactionScope(Optional ByVal isolationLevel As Transactions.IsolationLevel = Transactions.IsolationLevel.ReadCommitted) As TransactionScope
        ' MaximumTimeout is the machine-wide cap, so the scope times out only at that cap.
        Dim options As New TransactionOptions With {.IsolationLevel = isolationLevel, .Timeout = TransactionManager.MaximumTimeout}
        ' RequiresNew always starts a fresh transaction and never joins one the caller already
        ' has. Async flow lets the ambient transaction follow across Await. The caller must
        ' dispose the returned scope.
        Return New TransactionScope(TransactionScopeOption.RequiresNew, options, TransactionScopeAsyncFlowOption.Enabled)
    End Function

    Public Async Function SetDatabaseLastAccessedAsync(ByVal connectionString As String, ByVal subType As Integer, ByVal lastAccessedUtc As Date, ByVal lastAccessedSoftware As String, silentMode As Boolean) As Task(Of Boolean)
        Try
            ' Opens and disposes its own connection. A failure either opening it or updating is
            ' reported and returns False.
            Using conn As New SqlConnection(connectionString)
                Await conn.OpenAsync()
                Return Await SetDatabaseLastAccessedAsync(conn, subType, lastAccessedUtc, lastAccessedSoftware, silentMode)
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(Nothing, $"updating the Database Last Accessed {lastAccessedUtc.ToString} (UTC) (sub type {subType}) for the connection '{connectionString}'", ex, silentMode, False)
            Return False
        End Try
    End Function

    Public Async Function SetDatabaseLastAccessedAsync(ByVal databaseConnection As SqlConnection, ByVal subType As Integer, ByVal lastAccessedUtc As Date, ByVal lastAccessedSoftware As String, ByVal silentMode As Boolean) As Task(Of Boolean)
        If databaseConnection Is Nothing Then Return False
        Try
            ' Matches on SubType alone, so every database type with that sub type is stamped.
            ' There is no INSERT, and True is returned even when no row matched.
            Using newCommand As New SqlCommand("UPDATE DescriptionV5 
                                                   SET [LastAccessedDateUtc]=@LastAccessedDateUtc, [LastAccessedSoftware]=@LastAccessedSoftware
                                                   WHERE [SubType]=@SubType", databaseConnection)
                With newCommand.Parameters
                    .Add("@SubType", SqlDbType.Int).Value = subType
                    ' ToUniversalTime leaves a Utc value unchanged but treats Local and
                    ' Unspecified values as local time and shifts them. An Unspecified value
                    ' already holding UTC is therefore moved by the local offset.
                    .Add("@LastAccessedDateUtc", SqlDbType.DateTime).Value = lastAccessedUtc.ToUniversalTime
                    .Add("@LastAccessedSoftware", SqlDbType.NVarChar).Value = lastAccessedSoftware
                End With
                Await newCommand.ExecuteNonQueryAsync()
                Return True
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(Nothing, $"updating the Database Last Accessed {lastAccessedUtc.ToString} (UTC) (sub type {subType}) for the connection '{databaseConnection.ConnectionString}'", ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the requested database description in the Description Table
    ''' </summary>
    ''' <param name="databaseConnection">Connection to use to write</param>
    ''' <param name="dbType">database type to set</param>
    ''' <param name="subType">Subtype to describe</param>
    ''' <param name="description">Description to set</param>
    ''' <returns>True/False if success plus a failMessage if applicable</returns>
    ''' <remarks></remarks>
    ''' <seealso cref="DatabaseDescription.DatabaseTypeEnum"/>
    Public Async Function SetDatabaseDescriptionAsync(ByVal databaseConnection As SqlConnection, ByVal dbType As DatabaseDescription.DatabaseTypeEnum, ByVal subType As Integer, ByVal description As String) As Task(Of BooleanResult)
        ' Only updates an existing row and never inserts one.
        If databaseConnection Is Nothing Then Return New BooleanResult With {.FailMessage = "No connection supplied"}
        Try
            Using newCommand As New SqlCommand("UPDATE DescriptionV5 
                                                   SET [Description]=@Description
                                                   WHERE [Type]=@DBType AND [SubType]=@SubType", databaseConnection)
                With newCommand.Parameters
                    .Add("@DBType", SqlDbType.Int).Value = dbType
                    .Add("@SubType", SqlDbType.Int).Value = subType
                    .Add("@Description", SqlDbType.NVarChar).Value = description
                End With
                Dim rowsAffected = Await newCommand.ExecuteNonQueryAsync()
                ' FalseResult means no row matched both Type and SubType.
                Return If(rowsAffected > 0, BooleanResult.TrueResult, BooleanResult.FalseResult)
            End Using
        Catch ex As Exception
            ' Errors are always reported silently and returned in the result.
            Dim message = ___BRDebug.ReportError(Nothing, $"updating the Database description to {description.ToString} (sub type {subType}) for the connection '{databaseConnection.ConnectionString}'", ex, True, False)
            Return New BooleanResult(False, message, ex)
        End Try
    End Function


    ''' <summary>
    ''' Reads all table names matching 'nameLike' (if supplied) from the Database (nameLike should contain wildcards)
    ''' </summary>
    Public Async Function ReadAllTablesAsync(ByVal databaseConnection As SqlConnection, ByVal nameLike As String, ByVal silentMode As Boolean) As Task(Of List(Of String))
        ' Follows the same contract as ReadAllTables: Nothing on error, an empty list when nothing
        ' matches.
        If databaseConnection Is Nothing Then Return Nothing
        Try
            Dim commandText = "SELECT name from sys.tables WHERE TYPE = 'U'"
            If Not String.IsNullOrWhiteSpace(nameLike) Then commandText &= " AND  [NAME] LIKE @nameLike"
            Using newCommand As New SqlCommand(commandText, databaseConnection)
                If Not String.IsNullOrWhiteSpace(nameLike) Then newCommand.Parameters.Add("@nameLike", SqlDbType.NVarChar).Value = nameLike
                Dim result As New List(Of String)
                Using reader = Await newCommand.ExecuteReaderAsync
                    While Await reader.ReadAsync
                        result.Add(SafeItem(CType(reader, DbDataReader), "Name", ""))
                    End While
                    Return result
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError($"reading table names {If(nameLike, "")} from the database connection {databaseConnection.ConnectionString} ", ex, silentMode, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Executes the specified script against the specified connection
    ''' </summary>
    ''' <param name="cn">Connection to run the script against</param>
    ''' <param name="sqlScript">Script to execute</param>
    ''' <returns></returns>
    ''' <remarks>Splits on any 'GO' statements (case ignored) as well</remarks>
    Public Async Function ExecuteSqlScriptAsync(ByVal cn As SqlConnection, ByVal sqlScript As String, ByVal timeoutSeconds As Integer) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Normal, $"script: '{sqlScript}', timeout: {timeoutSeconds.ToString}")
        Dim statements = SplitSqlStatements(sqlScript)
        For Each statement In statements
            Dim message = $"Executing SQL Script '{statement}'"
            ___BRDebug.Append(message)
            Try
                ' CommandTimeout applies to each batch separately, and 0 means no limit. A
                ' negative value throws while the command is built, and the outer catch turns that
                ' into a failed result.
                Using cmd = New SqlCommand(statement, cn) With {.CommandTimeout = timeoutSeconds}
                    Try
                        Dim result = Await cmd.ExecuteNonQueryAsync()
                    Catch ex As SqlException When ex.Number = 2714 ' "There is already an object called 'xxxx' in the database."
                        ' log a message
                        message = "Object already exists, skipping."
                        ___BRDebug.Append(message)
                    Catch ex As SqlException When ex.Number = 1913 ' "The operation failed because an index or statistics with name 'xxxxxx' already exists on table 'xxxxxxx'."
                        ' log a message
                        message = "Index already exists, skipping."
                        ___BRDebug.Append(message)
                    Catch ex As SqlException When ex.Number = 3701 ' Cannot drop the index 'MessagesV5.messagetimeindex', because it does not exist or you do not have permission.
                        ' log a message
                        message = "Index already removed, skipping."
                        ___BRDebug.Append(message)
                    Catch ex As SqlException When ex.Number = 1505 ' Duplicate index 'MessagesV5_MessageAlertIndex' already exists.
                        ' log a message
                        message = "Duplicate index already exists, skipping."
                        ___BRDebug.Append(message)
                    Catch ex As SqlException ' Some other SQL error?
                        Dim failMessage = ___BRDebug.ReportError($"executing the the SQL script '{statement}'", ex, True)
                        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
                        Return New BooleanResult(False, ex) With {.FailMessage = failMessage}
                    Catch ex As Exception
                        Dim failMessage = ___BRDebug.ReportError($"executing the the SQL script '{statement}'", ex, True, False)
                        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
                        Return New BooleanResult(False, ex) With {.FailMessage = failMessage}
                    End Try
                End Using
            Catch ex As Exception
                Dim failMessage = ___BRDebug.ReportError($"creating a SQL Command to execute the script '{statement}'", ex, True, False)
                ___BRDebug.ExitMethod2(DebugMode.Normal, "")
                Return New BooleanResult(False, ex) With {.FailMessage = failMessage}
            End Try
        Next
        ___BRDebug.ExitMethod2(DebugMode.Normal, "Success")
        Return New BooleanResult(True)
    End Function

    ''' <summary>
    ''' Returns true if we can request SQL Notifications on this connection (ie we prevent problems if services etc are stopped/started whilst app running)
    ''' </summary>
    Public Function CanRequestNotifications() As Boolean
        Try
            ' This code is to stop (or simplify getting) the software throwing errors on the development machine if attempting to use queries whilst the data is being entered into and SQL services & routines are stopped by debuggers etc.
            Dim perm As New SqlClientPermission(Security.Permissions.PermissionState.Unrestricted)
            ' Demand throws when the caller lacks unrestricted SqlClient permission, and any
            ' exception gives False.
            perm.Demand()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks options on the database - returns TRUE if the options check out or have been fixed.
    ''' </summary>
    ''' <param name="sqlConnection">connection to check</param>
    ''' <param name="databaseName">database to check</param>
    ''' <param name="options">Flags specifying which options to check</param>
    ''' <param name="silentMode">indicates report errors silently via a beep, or throw error and stop </param>
    ''' <returns>TRUE</returns>
    Public Function CheckSQLDatabaseOptions(ByVal sqlConnection As SqlConnection, ByVal databaseName As String, ByVal options As CheckSQLDbOptionsFlags, ByVal silentMode As Boolean) As Boolean
        ' options is a bit mask, and each check runs only when its bit is set. For example,
        ' options = 5 (HasValidOwner Or BrokerIsEnabled) runs the owner and broker checks only.
        ___BRDebug.EnterMethod2(DebugMode.Normal, $"Options: {options}")
        ' Pooled connections keep the isolation level of their last transaction, so it is reset
        ' before any checks run. Any failure of the reset is ignored.
        ResetIsolationLevel(sqlConnection)

        Dim message As String
        ' only check owner 
        If (options And CheckSQLDbOptionsFlags.HasValidOwner) Then
            message = "Checking Database Owner via SID"
            ___BRDebug.Append(message)
            ' suser_sname returns NULL when the SID recorded for dbo has no matching login on this
            ' server. The branch below repairs that case by giving ownership to sa.
            Using currentOwner As New SqlCommand("select suser_sname((select sid from sys.database_principals where name = N'dbo'));", sqlConnection)
                Try
                    Dim result = ExecuteScalarRetry(currentOwner)
                    ' Only a NULL owner name triggers the change. Any owner that resolves to a
                    ' login name is left alone.
                    If IsDBNull(result) Then
                        message = "Setting dbo to sa"
                        ___BRDebug.Append(message)
                        ' The name is bracket-quoted with ']' doubled, so "Db]1" becomes
                        ' "[Db]]1]". A null name becomes "[]".
                        Using resetdboCommand As New SqlCommand("ALTER AUTHORIZATION ON DATABASE::" &
                                           "[" & If(databaseName, "").Replace("]", "]]") & "]" & " TO [sa]", sqlConnection)
                            Try
                                ExecuteNonQueryRetry(resetdboCommand)
                            Catch ex As Exception
                                ' A failure to change the owner is reported but does not make the
                                ' method return False. Only the snapshot, broker and auto-close
                                ' ALTERs can do that.
                                ___BRDebug.ReportError($"resetting the Database Owner for the database '{databaseName}' to 'sa' (which was being attempted because the current database owner is not set)", ex, silentMode)
                            End Try
                        End Using
                    Else
                        message = $"Current dbo:'{result}'"
                        ___BRDebug.Append(message)
                    End If
                Catch ex As Exception
                    ' Database error reading the owner spid
                End Try
            End Using
        End If

        ' Now read/write snapshot (which might be turned off by the  activate broker command!
        If (options And CheckSQLDbOptionsFlags.ReadCommittedSnapshotIsOn) Then
            Dim isolationLevelSnapshot As Boolean = False
            message = "Checking Isolation Level"
            ___BRDebug.Append(message)

            Using isolationLevelCommand As New SqlCommand("Select is_read_committed_snapshot_on FROM sys.databases WHERE name=@DBName", sqlConnection)
                isolationLevelCommand.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = databaseName
                Try
                    ' If this read fails, the flag stays False and the ALTER below is still
                    ' attempted.
                    isolationLevelSnapshot = CBool(ExecuteScalarRetry(isolationLevelCommand))
                Catch ex As Exception
                    ___BRDebug.ReportError($"reading the database Isolation Level for the database '{databaseName}' (this may cause problems With reading And writing information from the database)", ex, silentMode, False)
                End Try
            End Using
            If (Not isolationLevelSnapshot) Then
                message = "Altering Isolation Level"
                ___BRDebug.Append(message)

                ' Oops..database wasn't set up properly
                Try
                    ' Turning READ_COMMITTED_SNAPSHOT on succeeds only when this is the only
                    ' connection in the database. With no termination clause, this ALTER waits for
                    ' the other connections to leave rather than failing.
                    Using resetIsolationLevel As New SqlCommand($"ALTER DATABASE [{If(databaseName, "").Replace("]", "]]")}] Set READ_COMMITTED_SNAPSHOT {"On"}", sqlConnection)
                        resetIsolationLevel.ExecuteNonQuery()
                    End Using
                Catch ex As Exception
                    ___BRDebug.ReportError("SQL altering the database To Set the Database Isolation Level", ex, silentMode, False)
                    ___BRDebug.ExitMethod2(DebugMode.Normal, "Failed To ALTER the database To Set the isolation level")
                    Return False
                End Try
            End If
        End If

        If (options And CheckSQLDbOptionsFlags.BrokerIsEnabled) Then
            Dim brokerEnabled As Boolean = False
            message = "Checking Broker is enabled"
            ___BRDebug.Append(message)

            Using BrokerEnabledCommand As New SqlCommand("Select is_broker_enabled FROM sys.databases WHERE name=@DBName", sqlConnection)
                BrokerEnabledCommand.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = databaseName
                Try
                    brokerEnabled = CBool(ExecuteScalarRetry(BrokerEnabledCommand))
                Catch ex As Exception
                    ___BRDebug.ReportError($"reading the state of the database Broker for the database '{databaseName}' (this may cause problems with automatically refreshing information from the database)", ex, silentMode)
                End Try
            End Using
            ' As with the snapshot check, a failed read leaves False, so enabling the broker is
            ' still attempted.
            If Not brokerEnabled Then
                ' Broker isn't ENABLED, so try to enable it on the database  level
                Try
                    message = "Setting Broker is enabled"
                    ___BRDebug.Append(message)

                    ' ENABLE_BROKER needs sole use of the database. WITH ROLLBACK IMMEDIATE rolls
                    ' back and disconnects every other session instead of waiting for it, so
                    ' running this check while other parts of the suite are connected cuts them
                    ' off.
                    Using resetBrokerEnabledCommand As New SqlCommand($"ALTER DATABASE [{If(databaseName, "").Replace("]", "]]")}] Set ENABLE_BROKER With ROLLBACK IMMEDIATE", sqlConnection)
                        resetBrokerEnabledCommand.ExecuteNonQuery()
                    End Using
                    ' Enabling the broker can turn snapshot off, so set it again when it was requested.
                    If (options And CheckSQLDbOptionsFlags.ReadCommittedSnapshotIsOn) Then
                        Using resetIsolationLevel As New SqlCommand($"ALTER DATABASE [{If(databaseName, "").Replace("]", "]]")}] Set READ_COMMITTED_SNAPSHOT {"On"}", sqlConnection)
                            resetIsolationLevel.ExecuteNonQuery()
                        End Using
                    End If
                Catch ex As Exception
                    ___BRDebug.ReportError("SQL altering the database To activate the SQL Broker", ex, silentMode, False)
                    ___BRDebug.ExitMethod2(DebugMode.Normal, "Failed To ALTER the database To ENABLE BROKER")
                    Return False
                End Try
            End If
        End If

        ' This next statement makes sure that the Database is kept AWAKE all the time - this is to optimise its performance when it can be called up at any time!
        If (options And CheckSQLDbOptionsFlags.SetAutoCloseToOff) Then
            Dim autoClose As Boolean = False
            message = "Checking AutoClose state"
            ___BRDebug.Append(message)

            Using autoCloseCommand As New SqlCommand("Select is_auto_close_on FROM sys.databases WHERE name=@DBName", sqlConnection)
                autoCloseCommand.Parameters.Add("@DBName", SqlDbType.NVarChar).Value = databaseName
                Try
                    autoClose = CBool(ExecuteScalarRetry(autoCloseCommand))
                Catch ex As Exception
                    ' Database error deciding if autoclose
                    ___BRDebug.ReportError($"reading the state of the database autoclose for the database '{databaseName}'", ex, silentMode)
                End Try
            End Using

            ' Here a failed read leaves autoClose False, so no ALTER is attempted. This is the
            ' opposite of the snapshot and broker checks.
            If autoClose Then
                Try
                    message = "Setting AutoClose to false "
                    ___BRDebug.Append(message)

                    ' WITH NO_WAIT makes the ALTER fail at once rather than block when it cannot
                    ' get the access it needs. That failure makes the method return False.
                    Using resetAutoCloseCommand As New SqlCommand($"ALTER DATABASE [{If(databaseName, "").Replace("]", "]]")}] SET AUTO_CLOSE OFF WITH NO_WAIT ", sqlConnection)
                        resetAutoCloseCommand.ExecuteNonQuery()
                    End Using
                Catch ex As Exception
                    ___BRDebug.ReportError("SQL altering the database To disable auto-close ", ex, silentMode, False)
                    ___BRDebug.ExitMethod2(DebugMode.Normal, "Failed To ALTER the database To AUTO_CLOSE OFF")
                    Return False
                End Try
            End If
        End If
        ___BRDebug.ExitMethod2(DebugMode.Normal, "Success")
        Return True
    End Function

    ''' <summary>
    ''' Resets the connection isolation level - to be used in preference to BeginTransaction.rollback as that causes a return to the DB server
    ''' </summary>
    ''' <param name="cn"></param>
    ''' <remarks></remarks>
    Sub ResetIsolationLevel(ByVal cn As SqlConnection)
        If cn IsNot Nothing Then
            Try
                ' Beginning and committing an empty transaction sets the connection's isolation
                ' level back without a rollback. The connection must be open with no pending
                ' transaction. Otherwise the exception is ignored and nothing changes.
                cn.BeginTransaction() _
                          .Commit()
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' returns a list of SQL Instances on the local machine
    ''' </summary>
    ''' <returns>list of instances</returns>
    ''' <remarks>Obviously just looks in the registry, so will return instances that are 'off' and may also miss packaged instances</remarks>
    Public Function GetLocalSQLDBInstances(ByVal minimumVersion As Version) As List(Of String)
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        Dim instances As New List(Of String)
        ' On a 64-bit OS both the 32-bit and 64-bit registry views are read. An instance listed in
        ' both therefore appears twice until the Distinct below.
        Try
            ' say we have OS entries 32 and 64
            For i = 1 To If(Environment.Is64BitOperatingSystem, 2, 1)
                ' i=1, 32 bit on 64-bit OS, i=2 = 64-bit OS on 64-bit machine, only 1 on 32bit OS
                Dim view = If(i = 1, RegistryView.Registry32, RegistryView.Registry64)
                ' first open the HKLM key (no need to close)
                Using hklm As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view)
                    Using rKey As RegistryKey = hklm.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL", False)
                        If rKey IsNot Nothing Then
                            ' Value names are instance names, used in the returned "MACHINE\NAME"
                            ' text. The value data is the instance ID, used in the version key
                            ' path.
                            For Each keyName As String In rKey.GetValueNames
                                If minimumVersion IsNot Nothing Then
                                    ' check the version
                                    Try
                                        Dim regPath As String
                                        Dim instanceName = rKey.GetValue(keyName)
                                        regPath = $"SOFTWARE\Microsoft\Microsoft SQL Server\{instanceName}\MSSQLServer\CurrentVersion"
                                        Using versionKey = hklm.OpenSubKey(regPath, False)
                                            If versionKey IsNot Nothing Then
                                                Dim ver = CType(versionKey.GetValue("CurrentVersion"), String)
                                                ' For example, "15.0.2000.5" is included for a
                                                ' minimum of 14.0. An unreadable or unparsable
                                                ' version skips only that instance.
                                                Dim foundVersion = Version.Parse(ver)
                                                If foundVersion >= minimumVersion Then instances.Add(Environment.MachineName & "\" & keyName)
                                            End If
                                        End Using
                                    Catch ex As Exception
                                        ' couldnt read requested version
                                    End Try
                                Else
                                    instances.Add(Environment.MachineName & "\" & keyName)
                                End If
                            Next
                        End If
                    End Using
                End Using
            Next
            ' Distinct compares names case-sensitively. Any error returns Nothing, not an empty
            ' list.
            Return instances.Select(Function(x) x).Distinct.ToList
        Catch ex As Exception
            Return Nothing
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Function

    ''' <summary>
    ''' Returns a list of sql local database versions
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLocalDBVersions() As List(Of String)
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        '// get available installed versions from HKLM (machine-level) git: HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Microsoft SQL Server Local DB\Installed Versions
        Dim listName = "Installed Versions"
        Dim regPath As String = "SOFTWARE\Microsoft\Microsoft SQL Server Local DB\" & listName
        Dim availableVersions As New List(Of String)
        Try
            ' Only the native registry view is read here.
            Dim view = If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Registry32)
            Using hklm As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view)
                Using localMachineInstances As RegistryKey = hklm.OpenSubKey(regPath, False)
                    If localMachineInstances IsNot Nothing Then
                        ' OpenSubKey gives Nothing for a subkey that cannot be opened. The
                        ' exception that follows is caught, and that version is skipped.
                        For Each keyName As String In localMachineInstances.GetSubKeyNames
                            'verify that child subkey is valid
                            Using aSqlLocalDBInstance As RegistryKey = localMachineInstances.OpenSubKey(keyName, False)
                                Dim foundParentInstance As String
                                Try
                                    ' ParentInstance is read only as a check. With "" as the
                                    ' default, a missing value still passes.
                                    foundParentInstance = aSqlLocalDBInstance.GetValue("ParentInstance", "").ToString
                                    'By here, we should have valid versions and parent instances.
                                    availableVersions.Add(keyName)
                                    aSqlLocalDBInstance.Close()
                                Catch ex As Exception
                                End Try
                            End Using
                        Next
                    End If
                End Using
            End Using
            Return availableVersions
        Catch ex As Exception
            Return Nothing
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Function

    ''' <summary>
    ''' Returns a list of SQL LocalDB Instances
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLocalDBInstances() As List(Of String)
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        Try
            ' Runs the sqllocaldb tool through cmd.exe and returns each non-blank output line as
            ' an instance name.
            Using proc As New Process
                With proc.StartInfo
                    .UseShellExecute = False
                    .RedirectStandardOutput = True

                    .FileName = "cmd.exe"
                    .Arguments = "/C sqllocaldb info"
                    .CreateNoWindow = True
                    .WindowStyle = ProcessWindowStyle.Hidden
                End With
                proc.Start()
                ' Standard output is read to the end before WaitForExit. Waiting first could hang
                ' once the output filled the pipe buffer.
                Dim result = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()

                ' Empty output returns Nothing rather than an empty list.
                If result Is Nothing OrElse result.Trim.Length = 0 OrElse result.Contains("not recognized") Then
                    ___BRDebug.ExitMethod2(DebugMode.Normal, "no results")
                    Return Nothing
                End If
                ' Lines are split on Environment.NewLine (CR LF), and blank lines are dropped
                ' below.
                Dim initialInstances = result.Split({Environment.NewLine}, StringSplitOptions.None)
                ' go through the items
                Dim finalInstances As New List(Of String)
                For Each instance In initialInstances
                    If instance.Trim.Length > 0 Then finalInstances.Add(instance)
                Next
                Return finalInstances
            End Using
        Catch ex As Exception
            Return Nothing
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        End Try
    End Function

End Module
