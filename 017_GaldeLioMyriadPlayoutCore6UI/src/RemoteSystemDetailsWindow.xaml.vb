' Dialog for editing and testing the connection settings of a remote playout system. The
' constructor stores the database, the directory and the user, then assigns the settings through
' RemotePlayoutServerDetails, which also loads the stored password into the view. OkCommand reads
' the password back from the view, checks that the address, username and password are filled in,
' writes the connection through the Myriad database, signals a settings change and closes with
' DialogResult True. The test button runs the same check and then tries a real connection, while
' IsBusy keeps OkCommand disabled until the test ends.
#Region " Imports "

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Helpers
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports Prism.Commands
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows

#End Region

Partial Public Class RemoteSystemDetailsWindow : Implements INotifyPropertyChanged

#Region " Notify Property Changed Implementation "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged( _
 ByVal propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

#End Region 'Notify Property Changed Implementation

#Region " Public Properties "

    ''' <summary>
    ''' Records window analytics. ProcessOk and CancelButton_Click report the user's choice to it,
    ''' and it is also passed to the replication preparation during a test.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New Common6.Metrics.WindowWatcher(Me)
    Private ReadOnly _MyriadDatabase As MyriadDatabaseCore6.MyriadDatabase
    Private ReadOnly _CurrentUser As MyriadUser
    Private ReadOnly _DirectoryDatabase As DirectoryDatabase

#End Region 'Public Properties

#Region " IsBusy / CanExecuteChanged "

    Dim _IsBusy As Boolean
    Property IsBusy() As Boolean
        Get
            Return _IsBusy
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change notifies. Each change re-evaluates every DelegateCommand's
            ' CanExecute, so OkCommand (through CanProcessOk) is disabled while a connection test
            ' runs and enabled again afterwards.
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged(NameOf(IsBusy))
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

#End Region 'IsBusy / CanExecuteChanged

    ''' <summary>
    ''' Starts as an empty settings object. The constructor replaces it with the caller's settings.
    ''' </summary>
    Private _RemotePlayoutServerDetails As New RemoteDatabaseSettings
    Public Property RemotePlayoutServerDetails() As RemoteDatabaseSettings
        Get
            Return _RemotePlayoutServerDetails
        End Get
        Set(ByVal value As RemoteDatabaseSettings)
            ' When the current value is Nothing, any assignment is taken. Otherwise an equal value
            ' is ignored, and the view's password field is left untouched.
            If _RemotePlayoutServerDetails Is Nothing OrElse
                Not _RemotePlayoutServerDetails.Equals(value) Then
                _RemotePlayoutServerDetails = value
                ' Keeps the view's password field in step with the new settings. A Nothing
                ' settings object or a Nothing password clears the field to an empty string.
                RemotePlayoutServerDetailsView.SetPassword(If(_RemotePlayoutServerDetails?.Password, ""))
                NotifyPropertyChanged(NameOf(RemotePlayoutServerDetails))
            End If
        End Set
    End Property

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is installed only under the dark theme, once the window handle
        ' exists.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal database As MyriadDatabase, ByVal directoryDatabase As DirectoryDatabase,
                   ByVal serverDetails As RemoteDatabaseSettings, ByVal user As MyriadUser)

        ' This call is required by the designer.
        InitializeComponent()

        _MyriadDatabase = database
        _DirectoryDatabase = directoryDatabase
        _CurrentUser = user
        RemotePlayoutServerDetails = serverDetails
    End Sub

    Private Sub Show()
        MyBase.Show()
    End Sub


#Region " OkCommand "

    ''' <summary>
    ''' The command is typed on MediaItemViewModel, but neither handler uses the argument. ProcessOk
    ''' takes no parameter at all, and CanProcessOk looks only at IsBusy.
    ''' </summary>
    Private _OkCommand As New DelegateCommand(Of MediaItemViewModel)(AddressOf ProcessOk, AddressOf CanProcessOk)
    Public ReadOnly Property OkCommand() As DelegateCommand(Of MediaItemViewModel)
        Get
            Return _OkCommand
        End Get
    End Property
    Private Function CanProcessOk(ByVal arg As MediaItemViewModel) As Boolean
        Return Not IsBusy
    End Function

    Private Async Sub ProcessOk()

        ' The password lives only in the view until it is copied here. If the view is Nothing, the
        ' password becomes Nothing and fails the check that follows.
        RemotePlayoutServerDetails.Password = RemotePlayoutServerDetailsView?.GetPassword
        If String.IsNullOrWhiteSpace(RemotePlayoutServerDetails.ComputerAddress) OrElse
                String.IsNullOrWhiteSpace(RemotePlayoutServerDetails.Username) OrElse
                String.IsNullOrWhiteSpace(RemotePlayoutServerDetails.Password) Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterServerNameUserNamePasswordText, GetApplicationTitle,
                            MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' The settings are written before anything else happens. A returned failure or exception
        ' message stops the dialog from closing. A Nothing result yields a Nothing message, so
        ' processing continues as a success.
        Dim RemoteNetworkDetailsMessageResult As BooleanResult = Await _MyriadDatabase.WriteDatabaseConnectionAsync(RemotePlayoutServerDetails)
        If Not String.IsNullOrWhiteSpace(RemoteNetworkDetailsMessageResult?.FailOrExceptionMessage) Then
            MessageBox.Show(RemoteNetworkDetailsMessageResult.FailOrExceptionMessage, GetApplicationTitle,
                            MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        ' Lets other listeners on the database know that the connection list changed.
        _MyriadDatabase.TriggerSettingsChanged(New MyriadDatabase.DatabaseConnectionsChanged)

        ' track event
        Dim properties As New Dictionary(Of String, String)()
        Dim metrics As New Dictionary(Of String, Double)()
        _WindowWatcher.TrackEvent("ProcessOk", properties, metrics)

        _WindowWatcher.UserClickedOk()              'close _WindowWatcher (determine click pattern analytics)
        ' Setting DialogResult closes a window opened with ShowDialog and returns True to the
        ' caller.
        DialogResult = True
    End Sub

#End Region 'OKCommand

    ''' <summary>
    ''' Cancel only records the choice for analytics here. No settings are written.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()          'close _WindowWatcher (determine click pattern analytics)
    End Sub

    Private Sub Me_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' Gives WPF formatting in this window the current thread's culture instead of the
        ' framework default language.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    ''' <summary>
    ''' Tests the entered settings without saving them. With ConnectByProfile set, it opens the
    ''' profile's directory database, logs in and opens the named Myriad database. Otherwise it
    ''' prepares a replication client over a remote connection.
    ''' </summary>
    Private Async Sub TestConnectionButton_Click(sender As Object, e As RoutedEventArgs) Handles TestConnectionButton.Click

        ' get the details from the screen
        If RemotePlayoutServerDetails Is Nothing Then Exit Sub
        With RemotePlayoutServerDetails
            ' Pulls the typed password into the settings, as ProcessOk does, before validating.
            .Password = RemotePlayoutServerDetailsView.GetPassword

            If String.IsNullOrWhiteSpace(.ComputerAddress) OrElse
                    String.IsNullOrWhiteSpace(.Username) OrElse
                    String.IsNullOrWhiteSpace(.Password) Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterServerNameUserNamePasswordText, GetApplicationTitle,
                                MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
        End With

        ' IsBusy is set only after validation passes, so an early Exit Sub above never leaves the
        ' OK command disabled.
        IsBusy = True

        ' Every failure path sets DisableCursorOverride before showing its message. The success
        ' path sets it back to False.
        Using busyCursor As New WaitCursor(Me)

            ' notifies user of Progress.
            Dim tokenSource As CancellationTokenSource = New CancellationTokenSource
            ' The progress object carries the cancellation source. It is shown by the progress
            ' window and passed into the replication preparation.
            Dim progress As New ProgressClass(My.Resources.PlayoutStringResources.TestingConnectionToRemoteSystemText) With {.MultiLine = True}
            progress.CancellationTokenSource = tokenSource

            Dim progressWindow As ProgressBarWindow = New ProgressBarWindow(progress) With {.Owner = Me}
            progressWindow.Show()

            ' Every Exit Sub inside this Try passes through the Finally, which clears IsBusy and
            ' closes the progress window.
            Try
                'test directory database
                If RemotePlayoutServerDetails.ConnectByProfile Then

                    ' settings...
                    Dim profileSettings As New SharedSettings
                    ' The test goes on only when LoadProfile's result, converted to Integer,
                    ' equals -1. Any other value leaves the handler without a message.
                    If CInt(profileSettings.LoadProfile(RemotePlayoutServerDetails.ProfileName, False, SharedSettings.LoadProfileReportingLevelFlags.All)) <> -1 Then
                        Exit Sub
                    End If

                    ' the directory database
                    Dim remoteDirectory As New DirectoryDatabase(New ProductInfo("Testing", "TEST", "Testing", 1234))
                    remoteDirectory.LoadProfile(RemotePlayoutServerDetails.ProfileName, False)

                    ' the directory database
                    remoteDirectory.SqlConnectionSettings = New GaldeLio.Common6.SqlConnectionSettings(profileSettings.FileLocations.SqlConnectionSettings.ConnectionString)
                    ' The profile's custom directory name replaces the default only when the flag
                    ' is set and the name is non-empty.
                    If profileSettings.FileLocations.UseCustomDirectoryName AndAlso Not String.IsNullOrEmpty(profileSettings.FileLocations.CustomDirectoryName) Then
                        remoteDirectory.DatabaseName = profileSettings.FileLocations.CustomDirectoryName
                    End If

                    ' If opening throws, the error is reported and execution continues to the
                    ' login step.
                    Try
                        If Not Await remoteDirectory.OpenDefaultDatabaseAsync(True, False) Then
                            busyCursor.DisableCursorOverride = True
                            MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.DirectoryDatabaseCouldNotBeOpenedText, GetApplicationTitle,
                                            MessageBoxButton.OK, MessageBoxImage.Warning)
                            Exit Sub
                        End If
                    Catch ex As Exception
                        busyCursor.DisableCursorOverride = True
                        ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.OpeningTheDirectoryDatabaseErrorText,
                                    ex, False, False)
                    End Try

                    Try
                        ' contacts id OTP
                        Dim loginContact As Contact = Await remoteDirectory.ValidateLoginWithOTPAsync(RemotePlayoutServerDetails.Username, RemotePlayoutServerDetails.Password, False, Nothing)
                        If loginContact Is Nothing Then
                            busyCursor.DisableCursorOverride = True
                            MessageBox.Show(My.Resources.PlayoutStringResources.YouCouldNotBeLoggedIntoRemoteDirectoryDatabaseText, GetApplicationTitle,
                                            MessageBoxButton.OK, MessageBoxImage.Warning)
                            Exit Sub
                        End If

                        ' result object
                        Dim currentUser As New MyriadUser
                        ' Copies the contact's data into a new MyriadUser, which then becomes the
                        ' remote directory's CurrentUser.
                        loginContact.CloneInto(currentUser)
                        loginContact = currentUser

                        ' set the user
                        remoteDirectory.CurrentUser = loginContact
                    Catch ex As Exception
                        busyCursor.DisableCursorOverride = True
                        ReportError(My.Resources.PlayoutStringResources.LoggingInToRemoteDirectoryDatabaseText,
                                    ex, False, False)
                        Exit Sub
                    End Try

                    'test database
                    Dim database As MyriadDatabase
                    Try

                        ' Built on the remote directory and the profile's file locations, then
                        ' opened by the entered database name. It is closed straight away because
                        ' only the open is being tested.
                        database = New GaldeLio.MyriadDatabaseCore6.MyriadDatabase(Nothing,
                                                                                            profileSettings.FileLocations,
                                                                                            remoteDirectory)
                        ' database
                        If Not Await database.OpenDatabaseAsync(RemotePlayoutServerDetails.DatabaseName,
                                                                profileSettings.FileLocations.SqlConnectionSettings.ConnectionString,
                                                                Nothing) Then
                            busyCursor.DisableCursorOverride = True
                            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.MyriadDatabase0CouldNotBeOpenedText,
                                                          RemotePlayoutServerDetails.DatabaseName), GetApplicationTitle,
                                            MessageBoxButton.OK, MessageBoxImage.Warning)
                            Exit Sub
                        End If

                        ' close database
                        database.CloseDatabase()
                    Catch ex As Exception
                        busyCursor.DisableCursorOverride = True
                        ReportError(String.Format(MyriadDatabaseCore6.My.Resources.RemoteResources.OpeningDatabaseValueText, RemotePlayoutServerDetails.DatabaseName),
                                    ex, False, False)
                        Exit Sub
                    Finally
                        ' Runs whether or not the database opened, once this block is reached.
                        remoteDirectory.CloseDatabaseAsync(False)
                    End Try

                Else

                    Dim remoteClient As ResClient
                    ' AutoReconnect is off so the client used for the test does not reconnect by
                    ' itself.
                    remoteClient = New ResClient(MyriadCore6.Connections.ClientApplicationTypeEnum.PlayoutRemote) With {.AutoReconnect = False}

                    Dim resReplicationClient As ObjectResult(Of ReplicationClient) = Await PlayoutCoreShared.PrepareResReplicationAsync(RemotePlayoutServerDetails,
                                                                         _MyriadDatabase,
                                                                         _DirectoryDatabase,
                                                                         0,
                                                                         _CurrentUser,
                                                                         remoteClient,
                                                                         Nothing,
                                                                         progress,
                                                                         _WindowWatcher,
                                                                         tokenSource.Token,
                                                                         False)
                    ' A Nothing result means preparation failed. The message is shown only when it
                    ' is non-empty, because a Nothing message compares as "" and fails the > ""
                    ' test.
                    If resReplicationClient.Result Is Nothing Then
                        If resReplicationClient.FailOrExceptionMessage > "" Then
                            busyCursor.DisableCursorOverride = True
                            MessageBox.Show(String.Format("{0}", resReplicationClient.FailOrExceptionMessage),
                                            GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        End If

                        Exit Sub
                    End If

                    ' The test client is disconnected unless it is already in the Disconnected
                    ' state.
                    If remoteClient IsNot Nothing Then
                        If remoteClient.ConnectionState <> MyriadCore6.Connections.Responses.ConnectionStateEnum.Disconnected Then
                            remoteClient.DisconnectAsync()
                        End If
                        remoteClient = Nothing
                    End If

                End If

                ' Reached only when no branch above exited early.
                busyCursor.DisableCursorOverride = False
                MessageBox.Show(My.Resources.PlayoutStringResources.ConnectionToRemoteSystemWasTestedSuccessfullyText,
                                GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

            Catch ex As Exception
                ' Any exception not caught by the inner handlers is reported here, and the Finally
                ' still resets the window's state.
                busyCursor.DisableCursorOverride = True
                ReportError(My.Resources.PlayoutStringResources.TestingConnectionToRemoteSystemErrorText, ex, False)
            Finally
                IsBusy = False
                progressWindow.Close()
            End Try

        End Using

        IsBusy = False

    End Sub

End Class
