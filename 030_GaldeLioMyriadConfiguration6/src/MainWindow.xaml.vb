Imports System.ComponentModel
Imports System.Windows
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public Class MainWindow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised through NotifyPropertyChanged so that bindings to PlayoutSettings, SharedSettings and
    ''' SimpleMode refresh.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Tracks this window for metrics. SaveButton_Click calls UserClickedOk on it once both
    ''' settings objects have saved.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New Common6.Metrics.WindowWatcher(Me)

#Region " Properties "

    Private _PlayoutSettings As PlayoutSettingsCore
    Public Property PlayoutSettings As PlayoutSettingsCore
        Get
            Return _PlayoutSettings
        End Get
        Set(value As PlayoutSettingsCore)
            ' Notifies only when the stored value is Nothing or not Equal to the new one.
            ' Assigning an equal object does nothing, while the first assignment always notifies,
            ' even when the new value is Nothing.
            If _PlayoutSettings Is Nothing OrElse Not _PlayoutSettings.Equals(value) Then
                _PlayoutSettings = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private _SharedSettings As SharedSettings
    ''' <summary>
    ''' The setter is private and is assigned only in the constructor. It follows the same equality
    ''' rule as PlayoutSettings.
    ''' </summary>
    Public Property SharedSettings As SharedSettings
        Get
            Return _SharedSettings
        End Get
        Private Set(value As SharedSettings)
            '--- Don't create a new 'sharedsettings' or there will be multiple instances without coordination!
            If _SharedSettings Is Nothing OrElse Not _SharedSettings.Equals(value) Then
                _SharedSettings = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private _SimpleMode As Boolean
    ''' <summary>
    ''' Set from the '/SimpleMode' command-line switch. When True, SaveButton_Click skips the
    ''' auto-open database check and leaves the multi-profile setting untouched.
    ''' </summary>
    Public Property SimpleMode As Boolean
        Get
            Return _SimpleMode
        End Get
        Set(value As Boolean)
            If Me._SimpleMode.Equals(value) = False Then
                Me._SimpleMode = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private _ProfileList As List(Of ProfileDescription)
    ''' <summary>
    ''' Reads all profiles from both location types on first access and caches the list. Later
    ''' profile edits are not reflected through this property.
    ''' </summary>
    Public ReadOnly Property ProfileList As List(Of ProfileDescription)
        Get
            If _ProfileList Is Nothing Then
                _ProfileList = Profiles.ReadAllProfiles(ProfileDescription.LocationTypeFlags.Both)
            End If
            Return _ProfileList
        End Get
    End Property

    Private ReadOnly _EditProfilesCommand As New DelegateCommand(AddressOf EditProfiles)
    Public ReadOnly Property EditProfilesCommand As DelegateCommand
        Get
            Return _EditProfilesCommand
        End Get
    End Property
    ''' <summary>
    ''' Opens the profile dialog in editing mode with no OK/Cancel buttons and nothing preselected.
    ''' Its return value is not used.
    ''' </summary>
    Private Sub EditProfiles()
        Dim profileParams As New SelectProfileParams With {
            .AllowEditing = True,
            .ShowOkCancelButtons = False,
            .SelectedProfileName = ""
        }
        SelectProfileWindow.Show(Me, ProfileDescription.LocationTypeFlags.Both, MyriadDatabaseCore6.My.Resources.DatabaseResources.EditProfilesText, profileParams)
    End Sub
#End Region

#Region " Sub-Functions "

    ''' <summary>
    ''' Loads both settings objects for the profile chosen in StartApplication, so
    ''' My.Application.ProfileName must already be set. Shared settings are loaded here reporting
    ''' warnings only; the full error report comes at save time from ValidateSettings.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        '---Add any initialization after the InitializeComponent() call.
        Me.SimpleMode = (Environment.CommandLine.IndexOf("/SimpleMode", StringComparison.InvariantCultureIgnoreCase) >= 0)

        '---Load the playout settings
        Dim settings As New PlayoutSettingsCore(LocationInfo.SoftwareTypeEnum.Windows)
        settings.LoadProfile(My.Application.ProfileName, True)
        Me.PlayoutSettings = settings

        '---Load the shared settings
        Dim loadedSharedSettings As New SharedSettings
        loadedSharedSettings.LoadProfile(My.Application.ProfileName, True, SharedSettings.LoadProfileReportingLevelFlags.Warnings)
        Me.SharedSettings = loadedSharedSettings

        '---Make sure there is a default SQL Server instance
        With Me.SharedSettings.FileLocations.SqlConnectionSettings
            ' For example, an empty ServerNameInstance becomes Standard mode with
            ' 'localhost\SQLExpress', and the connection string is rebuilt. This default stays
            ' only in the object until SaveProfile runs.
            If .ServerNameInstance = "" Then
                .SettingsMode = SqlConnectionSettings.SettingsModeEnum.Standard
                .ServerNameInstance = "localhost\SQLExpress"
                .UpdateConnectionString()
            End If
        End With

        ' The checkbox is set directly, not bound. SaveButton_Click writes it back only outside
        ' simple mode.
        Me.MultiProfilesEnabledCheckbox.IsChecked = Profiles.IsMultiProfilesEnabled
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Runs once the window's source is initialised. The background hook is applied only when a
        ' dark theme is current.
        If Common6.UI.TelerikMethods.Current.IsDarkTheme Then
            Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' CallerMemberName fills propName with the calling property's name, so setters call this
    ''' without arguments.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional propName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Sets the window language from the thread's current culture so that WPF bindings format
    ''' values in that culture. The window title combines the application title with the profile
    ''' name.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        EnterMethod()

        '---Set the form language
        Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

        '---Set the Window title
        Me.Title = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ValueProfileValueParenthesesText, My.Application.Info.Title, My.Application.ProfileName)

        ExitMethod()
    End Sub

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closing the main window shuts down the whole application, which raises Application_Exit.
        Application.Current.Shutdown()
    End Sub

    Private Sub FileExitMenu_Click(sender As Object, e As RoutedEventArgs) Handles FileExitMenu.Click
        Application.Current.Shutdown()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

    End Sub

    Private ReadOnly _SelectDatabaseCommand As New DelegateCommand(AddressOf SelectDatabase)
    Public ReadOnly Property SelectDatabaseCommand As DelegateCommand
        Get
            Return _SelectDatabaseCommand
        End Get
    End Property
    ''' <summary>
    ''' Lists the music databases on the shared SQL connection, with the current initial database
    ''' preselected. An empty return leaves InitialDatabase unchanged.
    ''' </summary>
    Private Sub SelectDatabase()
        Dim databaseParams As New SelectDatabaseParams With {
            .SelectedDatabase = _PlayoutSettings.Startup.InitialDatabase,
            .AllowEditing = True
        }
        Dim newDatabase As String = SelectDatabaseWindow.Show(Me, _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.Music, "Select database", databaseParams)
        If newDatabase <> "" Then _PlayoutSettings.Startup.InitialDatabase = newDatabase
    End Sub

#End Region

#Region " Save Button "

    ''' <summary>
    ''' Checks run in order, and any refusal stops before saving. First comes the auto-open database
    ''' check (skipped in simple mode), then the SQL connection test, where the user may continue
    ''' anyway, then the data directory check, and finally full settings validation.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        With _PlayoutSettings
            '----Do a few sanity checks
            If Not Me.SimpleMode Then
                If .Startup.AutoOpenDatabase And .Startup.InitialDatabase = "" Then
                    MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.NeedToSelectDatabaseToOpenWhenMyriadStartsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
            End If
        End With

        '******************************************** Do some final checking *********************************************************
        With _SharedSettings

            '----Test the SQL Server connection
            With .FileLocations

                ' A failed connection test only asks the user. Answering Yes carries on, and No is
                ' the default button.
                If Not .SqlConnectionSettings.TestServerConnection(10, False) Then
                    If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.MyriadCouldNotConnectToSQLServerValueAreYouSureContinuePromptText, .SqlConnectionSettings.Description), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
                End If

                '----Check the data directory exists
                Select Case CheckDirectoryIsValid(.Data, True, True)
                    ' An empty data path, or one that does not start with a drive letter or
                    ' network path, stops the save. A valid but missing path is offered for
                    ' creation, and if creation fails the user may still choose to save.
                    Case CheckDirectoryResultsEnum.IsEmpty
                        MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.MustSpecifyLocationForDataFilesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub

                    Case CheckDirectoryResultsEnum.InvalidPath
                        MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.MustStartDataLocationWithNetworkPathOrDriveLetterText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub

                    Case CheckDirectoryResultsEnum.ValidButMissing
                        If MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.DataFileLocationValueDoesNotExistCreateItPromptText, .Data), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
                        If Not SharedMethods.CreateDirectory(.Data, False) Then
                            If MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DoYouWantToContinueAndSaveSettingsAnywayPromptText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
                        End If
                End Select

            End With

            '---Finally, validate all the settings (We got a warning earlier - now we want the errors)
            If .ValidateSettings(SharedSettings.LoadProfileReportingLevelFlags.All, False) = SharedSettings.LoadSettingsResultEnum.CannotReadSettings Then Exit Sub
        End With

        '----Save the settings
        If Not Me.SimpleMode Then
            ' Written immediately, before either settings object saves, so it persists even if a
            ' later save fails.
            Profiles.IsMultiProfilesEnabled = MultiProfilesEnabledCheckbox.IsChecked.Value
        End If
        ' Because of AndAlso, shared settings are saved only if the playout settings saved. The
        ' metrics click and the confirmation message happen only when both succeed.
        If Me._PlayoutSettings.SaveProfile AndAlso Me._SharedSettings.SaveProfile Then
            _WindowWatcher.UserClickedOk()
            MessageBox.Show(Localisation.My.Resources.GeneralResources.YourSettingsHaveBeenSavedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

#End Region

End Class
