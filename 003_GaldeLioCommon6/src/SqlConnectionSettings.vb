' Holds the settings for reaching a SQL Server and turns them into a SqlClient connection string.
' The string is either built from separate fields (Standard mode) or used exactly as given
' (Advanced mode). Each field setter rebuilds the string through UpdateConnectionString and raises
' PropertyChanged, so bound views stay in step. ValidateConnectionString goes the other way,
' splitting a given string into those fields, while GetXml and SetXml save and restore the
' settings. The connection and test methods rebuild the string first, append per-call options, and
' report failures through ReportError instead of throwing.
Imports System.ComponentModel

Public Class SqlConnectionSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for one property name. Setters call it only after the backing field
    ''' and the connection string have been updated, so handlers read the new values.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Enums"
    Public Enum SettingsModeEnum
        Standard = 0
        Advanced = 1
    End Enum

    Public Enum AuthenticationModeEnum
        ''' <summary>
        ''' The Description attributes carry the display text for each authentication choice.
        ''' </summary>
        <Description("Windows Authentication")> Windows = 0
        <Description("SQL Server Authentication")> SQLServer = 1
    End Enum
#End Region

    Public Sub New()

        ' Builds a Standard-mode string from the field defaults, so a new instance never starts
        ' with an empty ConnectionString.
        UpdateConnectionString()

    End Sub

    Public Sub New(connectionString As String)

        ' The ConnectionString setter does not rebuild anything, so the given text survives until
        ' it is parsed.
        Me.ConnectionString = connectionString

        ValidateConnectionString()

        ' If parsing found a Data Source, the mode is Standard and this replaces the given text
        ' with the rebuilt form. In Advanced mode it returns False and leaves the text as given.
        UpdateConnectionString()

    End Sub

#Region "Properties"

    Public Property SettingsMode As SettingsModeEnum
        Get
            Return _SettingsMode
        End Get
        Set(value As SettingsModeEnum)
            ' Skips the rebuild and notification when the value is unchanged. The string setters
            ' below do the same, except that a Nothing backing field always counts as changed.
            If _SettingsMode.Equals(value) = False Then
                _SettingsMode = value
                UpdateConnectionString()
                NotifyPropertyChanged("SettingsMode")
            End If
        End Set
    End Property

    Public Property AuthenticationMode As AuthenticationModeEnum
        Get
            Return _AuthenticationMode
        End Get
        Set(value As AuthenticationModeEnum)
            If _AuthenticationMode.Equals(value) = False Then
                _AuthenticationMode = value
                UpdateConnectionString()
                NotifyPropertyChanged("AuthenticationMode")
                ' HasCredentials depends only on the authentication mode, so it is announced here
                ' as well.
                NotifyPropertyChanged("HasCredentials")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only for SQL Server login, where the login name and password take part in the string.
    ''' </summary>
    Public ReadOnly Property HasCredentials As Boolean
        Get
            Return (_AuthenticationMode = AuthenticationModeEnum.SQLServer)
        End Get
    End Property

    Public Property LoginName As String
        Get
            Return _LoginName
        End Get
        Set(value As String)
            If _LoginName Is Nothing OrElse _LoginName.Equals(value) = False Then
                _LoginName = value
                UpdateConnectionString()
                NotifyPropertyChanged("LoginName")
            End If
        End Set
    End Property

    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            If _Password Is Nothing OrElse _Password.Equals(value) = False Then
                _Password = value
                UpdateConnectionString()
                NotifyPropertyChanged("Password")
            End If
        End Set
    End Property

    Public Property ServerNameInstance As String
        Get
            Return _ServerNameInstance
        End Get
        Set(value As String)
            If _ServerNameInstance Is Nothing OrElse _ServerNameInstance.Equals(value) = False Then
                _ServerNameInstance = value
                UpdateConnectionString()
                NotifyPropertyChanged("ServerNameInstance")
            End If
        End Set
    End Property

    Public Property AdditionalParameters As String
        Get
            Return _AdditionalParameters
        End Get
        Set(value As String)
            If _AdditionalParameters Is Nothing OrElse _AdditionalParameters.Equals(value) = False Then
                _AdditionalParameters = value
                UpdateConnectionString()
                NotifyPropertyChanged("AdditionalParameters")
            End If
        End Set
    End Property

    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            If _ConnectionString Is Nothing OrElse _ConnectionString.Equals(value) = False Then
                _ConnectionString = value
                NotifyPropertyChanged("ConnectionString")
                ' Description returns this string in Advanced mode, so it changes along with it.
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Splits the current ConnectionString into ServerNameInstance, AuthenticationMode, LoginName,
    ''' Password and AdditionalParameters, and picks Standard or Advanced mode. It always returns
    ''' True, and a Nothing or empty string leaves everything untouched.
    ''' </summary>
    Public Function ValidateConnectionString() As Boolean

        Dim category As String
        Dim value As String
        Dim position As Integer

        ' Each property set below can call UpdateConnectionString, which in Standard mode
        ' overwrites _ConnectionString, so the text being parsed is kept here.
        Dim originalConnectionString As String = _ConnectionString

        If originalConnectionString > "" Then

            ' SQL Server login is assumed until an Integrated Security entry turns it on. A value
            ' of false or no keeps SQL Server login.
            AuthenticationMode = AuthenticationModeEnum.SQLServer

            ' Entries are split on every ';'. A trailing ';' yields an empty last entry, which
            ' matches no category and is skipped later.
            Dim sLines() As String = Split(originalConnectionString, ";")

            Dim blnServerFound As Boolean = False

            For sCount As Int16 = LBound(sLines) To UBound(sLines)

                ' get each attribute
                category = ParseLine(sLines(sCount), 1, "=", position, True, True)

                ' A nonzero position is treated as the index of the '=', and the value is
                ' everything after it. An entry without one gets an empty value.
                If position Then
                    value = Mid(sLines(sCount), position + 1)
                Else
                    value = ""
                End If

                Select Case LCase(category)
                    Case "data source"
                        blnServerFound = True
                        Me.ServerNameInstance = value
                        ' Recognised entries are blanked so they are not copied into
                        ' AdditionalParameters; the provider entry is not blanked and so stays
                        ' there.
                        sLines(sCount) = ""

                    Case "provider"
                        ' We leave the provider option in the connection string for older versions, as it is ignored

                    Case "integrated security"
                        ' Assume Windows Authentication unless the value turns it off
                        If LCase(Trim(value)) <> "false" AndAlso LCase(Trim(value)) <> "no" Then
                            ' For example, "SSPI" or "true" select Windows authentication.
                            Me.AuthenticationMode = AuthenticationModeEnum.Windows
                        End If
                        sLines(sCount) = ""

                    Case "uid"
                        Me.LoginName = value
                        sLines(sCount) = ""

                    Case "pwd"
                        Me.Password = value
                        sLines(sCount) = ""

                    Case "persist security info"
                        sLines(sCount) = ""

                    Case "datatypecompatibility"
                        sLines(sCount) = ""
                End Select

            Next sCount

            ' Example: "Data Source=srv;uid=a;pwd=b;Connect Timeout=5" gives server "srv", login
            ' "a", password "b" and AdditionalParameters "Connect Timeout=5;".
            If blnServerFound Then
                Me.SettingsMode = SettingsModeEnum.Standard

                ' If the connection string only contains the server and security options then remove them!
                Dim strAdditionalPart As String = ""

                For sCount As Int16 = LBound(sLines) To UBound(sLines)
                    If sLines(sCount) > "" Then
                        strAdditionalPart = strAdditionalPart & sLines(sCount) & ";"
                    End If
                Next sCount

                Me.AdditionalParameters = strAdditionalPart

                UpdateConnectionString()

            Else
                ' Without a Data Source entry the string cannot be rebuilt from fields, so it is
                ' kept whole as an Advanced string.
                Me.SettingsMode = SettingsModeEnum.Advanced
            End If

            ' Puts back the text that was parsed, undoing the rebuilds made by the setters above.
            Me.ConnectionString = originalConnectionString


        End If

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds _ConnectionString from the fields in Standard mode and returns True. In Advanced
    ''' mode it changes nothing and returns False. Example: server "srv", SQL login "sa", password
    ''' "p;w" gives Data Source=srv;uid=sa;Pwd="p;w";Persist Security Info=False;
    ''' </summary>
    Public Function UpdateConnectionString() As Boolean

        If _SettingsMode = SettingsModeEnum.Advanced Then
            Return False
        Else

            ' Build the connection string
            Dim strConnectionString As String = "Data Source=" & _ServerNameInstance & ";"

            If _AuthenticationMode = AuthenticationModeEnum.SQLServer Then
                strConnectionString &= "uid=" & QuoteConnectionValue(Me.LoginName) & ";"
                strConnectionString &= "Pwd=" & QuoteConnectionValue(Me.Password) & ";"
            Else
                ' using integrated security
                strConnectionString &= "Integrated Security=SSPI;"
            End If

            If Me.AdditionalParameters > "" Then
                strConnectionString &= Me.AdditionalParameters
                ' Keeps a separator before RequiredParameters when the extra text does not end in
                ' ';'.
                If Right(Me.AdditionalParameters, 1) <> ";" Then
                    strConnectionString &= ";"
                End If
            End If

            strConnectionString &= Me.RequiredParameters

            Me.ConnectionString = strConnectionString

            Return True
        End If

    End Function

    ''' <summary>
    ''' Standard mode writes every field, including the password. Advanced mode writes only the mode
    ''' and the string. Any other mode value returns Nothing.
    ''' </summary>
    Public Function GetXml() As XElement
        Select Case SettingsMode

            Case SettingsModeEnum.Standard
                Dim Element = New XElement("sqlConnectionSettings")
                Element.Add(XmlFn.ToXElement(SettingsMode, "settingsMode"))
                Element.Add(XmlFn.ToXElement(ServerNameInstance, "serverNameInstance"))
                Element.Add(XmlFn.ToXElement(AuthenticationMode, "authenticationMode"))
                Element.Add(XmlFn.ToXElement(LoginName, "loginName"))
                Element.Add(XmlFn.ToXElement(Password, "password"))
                Element.Add(XmlFn.ToXElement(AdditionalParameters, "additionalParameters"))
                Return Element

            Case SettingsModeEnum.Advanced
                Dim Element = New XElement("sqlConnectionSettings")
                Element.Add(XmlFn.ToXElement(SettingsMode, "settingsMode"))
                Element.Add(XmlFn.ToXElement(ConnectionString, "connectionString"))
                Return Element

            Case Else
                Return Nothing

        End Select

    End Function


    ''' <summary>
    ''' Returns False for Nothing or for an element with no child nodes. Otherwise it loads the
    ''' settings written by GetXml; each read passes a default as its third argument.
    ''' </summary>
    Public Function SetXml(xElement As XElement) As Boolean

        If xElement IsNot Nothing AndAlso xElement.Nodes.Count > 0 Then

            ' The mode is set first, so later setters rebuild the string only when it is Standard.
            Me.SettingsMode = XmlFn.ReadSettingFromXml(Of SettingsModeEnum)(xElement, "settingsMode", SettingsModeEnum.Standard)

            Select Case Me.SettingsMode

                Case SettingsModeEnum.Standard
                    Me.ServerNameInstance = XmlFn.ReadSettingFromXml(xElement, "serverNameInstance", "localhost\SQLExpress")
                    Me.AuthenticationMode = XmlFn.ReadSettingFromXml(Of AuthenticationModeEnum)(xElement, "authenticationMode", AuthenticationModeEnum.Windows)
                    Me.LoginName = XmlFn.ReadSettingFromXml(xElement, "loginName", "Myriad")
                    Me.Password = XmlFn.ReadSettingFromXml(xElement, "password", "myriad")
                    Me.AdditionalParameters = XmlFn.ReadSettingFromXml(xElement, "additionalParameters", "")
                    Me.UpdateConnectionString()


                Case SettingsModeEnum.Advanced
                    Me.ConnectionString = XmlFn.ReadSettingFromXml(xElement, "connectionString", "")
                    ' A stored Advanced string that contains a Data Source is parsed here and
                    ' switches back to Standard mode.
                    Me.ValidateConnectionString()

                Case Else
                    Return False
            End Select

            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Appended last to every Standard-mode string.
    ''' </summary>
    Public ReadOnly Property RequiredParameters As String
        Get
            Return "Persist Security Info=False;"
        End Get
    End Property



#Region "Connections"

    Public Function GetServerConnection(allowMultipleActiveResultsSets As Boolean,
                                        silentMode As Boolean) As SqlClient.SqlConnection

        ' An empty database name adds no Initial Catalog, and a timeout of 0 adds no Connection
        ' Timeout.
        Return GetDatabaseConnection("", 0, allowMultipleActiveResultsSets, silentMode)

    End Function

    Public Function GetDatabaseConnection(databaseName As String, silentMode As Boolean) As SqlClient.SqlConnection

        Return GetDatabaseConnection(databaseName, 0, False, silentMode)

    End Function

    Public Function GetDatabaseConnection(databaseName As String, timeoutSeconds As Integer, silentMode As Boolean) As SqlClient.SqlConnection

        Return GetDatabaseConnection(databaseName, timeoutSeconds, False, silentMode)

    End Function

    ''' <summary>
    ''' Returns an open connection that the caller must dispose, or Nothing on failure. Example:
    ''' with MARS, 15 seconds and "Sales", the string gains MultipleActiveResultSets=True;Connection
    ''' Timeout=15;Initial Catalog=Sales;
    ''' </summary>
    Public Function GetDatabaseConnection(databaseName As String, timeoutSeconds As Integer,
                                          allowMultipleActiveResultsSets As Boolean,
                                          silentMode As Boolean) As SqlClient.SqlConnection

        ' Rebuilds the string first so that field changes made since the last rebuild are
        ' included.
        Call UpdateConnectionString()

        If _ConnectionString = "" Then
            ' An empty string returns Nothing without any error report.
            Return Nothing
        End If

        Dim DatabaseConnection As New SqlClient.SqlConnection

        Dim fullConnectionString As String = ConnectionStringEndingInSemicolon()

        ' Extras are appended directly, so the string is made to end in ';' first. The Standard
        ' build always does.
        If allowMultipleActiveResultsSets Then
            fullConnectionString &= "MultipleActiveResultSets=True;"
        End If

        If timeoutSeconds > 0 Then
            fullConnectionString &= $"Connection Timeout={timeoutSeconds.ToInvariantString()};"
        End If

        If String.IsNullOrWhiteSpace(databaseName) = False Then
            fullConnectionString &= $"Initial Catalog={databaseName};"
        End If

        DatabaseConnection.ConnectionString = fullConnectionString

        Try
            DatabaseConnection.Open()
            Return DatabaseConnection

        Catch ex As Exception
            ' The failed connection is disposed here because it is never handed back to the
            ' caller.
            DatabaseConnection.Dispose()
            If databaseName = "" Then
                ' ConnectionStringForDisplay masks the password in the reported text.
                ReportError("opening a connection to SQL Server:" & vbLf & vbLf &
                            "(" & ConnectionStringForDisplay() & ")" & vbLf & vbLf, ex, silentMode, False)
            Else
                ReportError("opening a connection to the '" & databaseName & "' database " & vbLf & vbLf &
                            "(" & ConnectionStringForDisplay() & ")" & vbLf & vbLf, ex, silentMode, False)
            End If

            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Opens and closes a connection to the server with no Initial Catalog added.
    ''' </summary>
    Public Function TestServerConnection(timeoutSeconds As Integer,
                                         silentMode As Boolean) As Boolean

        Return TestDatabaseConnection("", timeoutSeconds, silentMode)

    End Function

    Public Function TestDatabaseConnection(databaseName As String, timeoutSeconds As Integer,
                                           silentMode As Boolean) As Boolean

        Call UpdateConnectionString()

        If _ConnectionString = "" Then
            Return False
        End If

        Try

            ' The WaitCursor object is disposed when the block ends, whether the test succeeds or
            ' throws.
            Using New WaitCursor
                Using dbConnection As New SqlClient.SqlConnection

                    Dim fullConnectionString As String = ConnectionStringEndingInSemicolon()
                    ' Unlike GetDatabaseConnection, the timeout is added even when it is zero.
                    fullConnectionString &= $"Connection Timeout={timeoutSeconds.ToInvariantString()};"

                    If String.IsNullOrWhiteSpace(databaseName) = False Then
                        fullConnectionString &= $"Initial Catalog={databaseName};"
                    End If

                    dbConnection.ConnectionString = fullConnectionString

                    dbConnection.Open()
                    dbConnection.Close()
                    Return True

                End Using
            End Using

        Catch ex As Exception
            ReportError("testing the SQL Database Server connection:" & vbLf & vbLf &
                        "'" & ConnectionStringForDisplay() & "'" & vbLf & vbLf, ex, silentMode, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks that the fields the current mode needs are filled in, showing a message box unless
    ''' silentMode is set. In SQL Server login, only the login name is required; an empty password
    ''' passes.
    ''' </summary>
    Public Function CheckSettingsValid(silentMode As Boolean) As Boolean

        Select Case _SettingsMode
            Case SettingsModeEnum.Standard

                If String.IsNullOrWhiteSpace(_ServerNameInstance) = True Then
                    If silentMode = False Then
                        Windows.MessageBox.Show("You must enter the name of the computer running SQL Server",
                                                GetApplicationTitle,
                                                Windows.MessageBoxButton.OK,
                                                Windows.MessageBoxImage.Exclamation)
                    End If
                    Return False

                End If

                Select Case _AuthenticationMode
                    Case AuthenticationModeEnum.Windows

                    Case AuthenticationModeEnum.SQLServer

                        ' A Nothing login name also equals "" in Visual Basic, so it fails this
                        ' check too.
                        If Me.LoginName = "" Then
                            If silentMode = False Then
                                Windows.MessageBox.Show("You have selected SQL Authentication but have not entered a login name",
                                                        GetApplicationTitle,
                                                        Windows.MessageBoxButton.OK,
                                                        Windows.MessageBoxImage.Exclamation)
                            End If
                            Return False
                        End If

                    Case Else
                        Return False
                End Select

            Case SettingsModeEnum.Advanced
                If String.IsNullOrWhiteSpace(_ConnectionString) = True Then
                    If silentMode = False Then
                        Windows.MessageBox.Show("You must enter the Advanced Connection String to use",
                                                GetApplicationTitle,
                                                Windows.MessageBoxButton.OK,
                                                Windows.MessageBoxImage.Exclamation)
                    End If

                    Return False

                End If
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Adds a ';' only when the string, ignoring trailing whitespace, does not already end in one,
    ''' so the appended options stay separate entries.
    ''' </summary>
    Private Function ConnectionStringEndingInSemicolon() As String
        If Me._ConnectionString.TrimEnd().EndsWith(";") Then Return Me._ConnectionString
        Return Me._ConnectionString & ";"
    End Function

    Private Shared Function QuoteConnectionValue(value As String) As String
        ' Only a value holding ';' is quoted; one already quoted is left as given.
        If String.IsNullOrEmpty(value) OrElse value.IndexOf(";"c) < 0 OrElse
           value.StartsWith("""") OrElse value.StartsWith("'") Then
            Return value
        End If
        ' Embedded double quotes are doubled inside the quotes. For example, a"b;c becomes
        ' "a""b;c".
        Return """" & value.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Replaces every occurrence of the password text with asterisks. An empty password is skipped,
    ''' because String.Replace throws on an empty search value.
    ''' </summary>
    Private Function ConnectionStringForDisplay() As String
        If String.IsNullOrEmpty(_ConnectionString) OrElse String.IsNullOrEmpty(_Password) Then
            Return _ConnectionString
        End If
        Return _ConnectionString.Replace(_Password, "*****")
    End Function

#End Region

    ''' <summary>
    ''' In Standard mode this gives, for example, "SQL Server:srv, Login name:sa" or "SQL
    ''' Server:srv, Windows Authentication". In Advanced mode it is the raw string.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            If _SettingsMode = SettingsModeEnum.Standard Then
                ' Simple connections
                Dim strDescription As String = "SQL Server:" & _ServerNameInstance
                If _AuthenticationMode = AuthenticationModeEnum.SQLServer Then
                    strDescription &= ", Login name:" & Me.LoginName
                Else
                    strDescription &= ", Windows Authentication"
                End If
                Return strDescription
            Else
                Return _ConnectionString
            End If
        End Get
    End Property


#Region "Async Methods"

    Public Async Function GetServerConnectionAsync(allowMultipleActiveResultsSets As Boolean,
                                                   silentMode As Boolean) As Task(Of SqlClient.SqlConnection)

        Return Await GetDatabaseConnectionAsync("", 0, allowMultipleActiveResultsSets, silentMode)

    End Function

    Public Async Function GetDatabaseConnectionAsync(databaseName As String, silentMode As Boolean) As Task(Of SqlClient.SqlConnection)

        Return Await GetDatabaseConnectionAsync(databaseName, 0, False, silentMode)

    End Function

    Public Async Function GetDatabaseConnectionAsync(databaseName As String,
                                                     timeoutSeconds As Integer,
                                                     silentMode As Boolean) As Task(Of SqlClient.SqlConnection)

        Return Await GetDatabaseConnectionAsync(databaseName, timeoutSeconds, False, silentMode)

    End Function

    ''' <summary>
    ''' Does the same as the synchronous GetDatabaseConnection, but opens with OpenAsync. On failure
    ''' it disposes the connection, reports the error and returns Nothing.
    ''' </summary>
    Public Async Function GetDatabaseConnectionAsync(databaseName As String, timeoutSeconds As Integer,
                                                     allowMultipleActiveResultsSets As Boolean,
                                                     silentMode As Boolean) As Task(Of SqlClient.SqlConnection)

        Call UpdateConnectionString()

        If _ConnectionString = "" Then
            Return Nothing
        End If

        Dim DatabaseConnection As New SqlClient.SqlConnection

        Dim fullConnectionString As String = ConnectionStringEndingInSemicolon()

        If allowMultipleActiveResultsSets Then
            fullConnectionString &= "MultipleActiveResultSets=True;"
        End If

        If timeoutSeconds > 0 Then
            fullConnectionString &= $"Connection Timeout={timeoutSeconds.ToInvariantString()};"
        End If

        If String.IsNullOrWhiteSpace(databaseName) = False Then
            fullConnectionString &= $"Initial Catalog={databaseName};"
        End If

        DatabaseConnection.ConnectionString = fullConnectionString

        Try

            Await DatabaseConnection.OpenAsync

            Return DatabaseConnection

        Catch ex As Exception
            DatabaseConnection.Dispose()
            If databaseName = "" Then
                ReportError("opening a connection to SQL Server:" & vbLf & vbLf &
                            "(" & ConnectionStringForDisplay() & ")" & vbLf & vbLf, ex, silentMode, False)
            Else
                ReportError("opening a connection to the '" & databaseName & "' database " & vbLf & vbLf &
                            "(" & ConnectionStringForDisplay() & ")" & vbLf & vbLf, ex, silentMode, False)
            End If

            Return Nothing

        End Try

    End Function

    Public Async Function TestServerConnectionAsync(timeoutSeconds As Integer,
                                         silentMode As Boolean) As Task(Of Boolean)

        Return Await TestDatabaseConnectionAsync("", timeoutSeconds, silentMode)

    End Function

    ''' <summary>
    ''' Does the same as TestDatabaseConnection, but awaits OpenAsync; the timeout is always
    ''' appended here as well.
    ''' </summary>
    Public Async Function TestDatabaseConnectionAsync(databaseName As String, timeoutSeconds As Integer,
                                           silentMode As Boolean) As Task(Of Boolean)

        Call UpdateConnectionString()

        If _ConnectionString = "" Then
            Return False
        End If

        Try

            Using New WaitCursor
                Using dbConnection As New SqlClient.SqlConnection

                    Dim fullConnectionString As String = ConnectionStringEndingInSemicolon()
                    fullConnectionString &= $"Connection Timeout={timeoutSeconds.ToInvariantString()};"

                    If String.IsNullOrWhiteSpace(databaseName) = False Then
                        fullConnectionString &= $"Initial Catalog={databaseName};"
                    End If

                    dbConnection.ConnectionString = fullConnectionString

                    Await dbConnection.OpenAsync()
                    dbConnection.Close()
                    Return True

                End Using
            End Using

        Catch ex As Exception
            ReportError("testing the SQL Database Server connection:" & vbLf & vbLf &
                        "'" & ConnectionStringForDisplay() & "'" & vbLf & vbLf, ex, silentMode, False)
            Return False
        End Try

    End Function


#End Region


#Region "Private"

    ''' <summary>
    ''' These initial values match the defaults SetXml falls back to. The connection string stays
    ''' empty only until the constructor builds it.
    ''' </summary>
    Private _SettingsMode As SettingsModeEnum = SettingsModeEnum.Standard
    Private _AuthenticationMode As AuthenticationModeEnum = AuthenticationModeEnum.Windows
    Private _LoginName As String = "Myriad"
    Private _Password As String = "myriad"
    Private _ServerNameInstance As String = "localhost\SQLExpress"
    Private _AdditionalParameters As String = ""
    Private _ConnectionString As String = ""

#End Region

End Class
