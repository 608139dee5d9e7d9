' A WPF dialog that edits a copy of one station export's settings and writes the accepted values
' back to the caller's object. Each Edit function sets ExportType, clones the caller's settings
' through a JSON round trip, and assigns the clone to Settings, which raises change notifications
' for the type-specific views. It then shows the window modally and, only when ShowDialog returns
' True, copies fields from the clone back to the original. OkButton_Click runs validation in a
' fixed order and sets DialogResult only if every check passes. Myriad database exports also fill
' the profile and database lists from a chosen profile.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Profiles
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.Common6.Databases
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.StationExports.EncoDAD
Imports GaldeLio.MyriadDatabaseCore6.StationExports.GenericText
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Myriad
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Nexgen
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayItLive
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayoutONE
Imports GaldeLio.MyriadDatabaseCore6.StationExports.mAirList
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Rcs
Imports GaldeLio.MyriadDatabaseCore6.StationExports.WideOrbit
Imports Newtonsoft.Json
Imports Prism.Commands

Namespace StationExports
''' <summary>
''' Implements INotifyPropertyChanged so that each property setter below can tell bindings to
''' refresh. Several read-only views are recomputed from _Settings, so they depend on the Settings
''' setter announcing them.
''' </summary>
Public Class StationExportSettingsWindow

    Implements INotifyPropertyChanged

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with the given name. Callers pass NameOf(...), so renaming a property
    ''' keeps the notification string in step with it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Created together with the window, with this window passed in. The OK and Cancel handlers
    ''' report the user's choice to it.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New WindowWatcher(Me)

    ''' <summary>
    ''' The background hook is applied only when the Telerik theme in use is dark. In a light theme
    ''' nothing extra is done here.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' Each check that fails shows a message and exits without setting DialogResult, so the dialog
    ''' stays open and the user can correct the value. The order is: description, then FTP protocol,
    ''' then the settings' own error list, then creation of the local folder.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If String.IsNullOrWhiteSpace(Settings.Description) Then
            MessageBox.Show(GeneralResources.PleaseEnterADescriptionForThisConnectionText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' The protocol is checked only for exports whose supported features include log export
        ' file locations, and only when those locations point at FTP.
        If HasLogExportFileLocations Then
            'Check the LogFileLocations
            Select Case Settings.LogFilesLocation.LocationType
                Case LogFilesLocation.LocationTypeEnum.Ftp
                    If Settings.LogFilesLocation.FtpHost.IndexOf("://", StringComparison.InvariantCultureIgnoreCase) < 0 Then
                        Settings.LogFilesLocation.FtpHost = $"ftp://{Settings.LogFilesLocation.FtpHost}"
                    End If
                    If Not (Settings.LogFilesLocation.FtpHost.StartsWith("ftp://", StringComparison.InvariantCultureIgnoreCase) OrElse Settings.LogFilesLocation.FtpHost.StartsWith("ftps://", StringComparison.InvariantCultureIgnoreCase)) Then
                        MessageBox.Show(GeneralResources.OnlyTheFtpOrFtpsProtocolsAreSupportedToConnectToAnFTPServerText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    End If
            End Select
        End If

        Dim thisExportType = ExportType
        ' GetSettingsErrors returns a text listing the problems it finds. The comparison with ""
        ' is True for any non-empty string, so any listed error stops the OK.
        Dim settingsString = Settings.GetSettingsErrors
        If settingsString > "" Then
            ' String.Format puts a line break in the first placeholder and the error text in the
            ' second placeholder of the resource message.
            MessageBox.Show(String.Format(DatabaseResources.ThisExportHasNotBeenFullyConfiguredErrorsText, vbCrLf, settingsString), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' This check runs last, so the folder is created only after every other check has passed.
        ' If CreateDirectory returns False, the dialog stays open.
        If HasLogExportFileLocations AndAlso Settings.LogFilesLocation.LocationType = LogFilesLocation.LocationTypeEnum.Local Then
            'Directory Security: OK so far as there is no sensitive info.
            If Not CreateDirectory(Settings.LogFilesLocation.FirstFilePath, False) Then Exit Sub
        End If

        ' The watcher is told about the OK before DialogResult is set. Setting DialogResult to
        ' True ends the modal loop, and ShowDialog then returns True to the Edit function that
        ' opened the window.
        _WindowWatcher.UserClickedOk()

        DialogResult = True
    End Sub


    ''' <summary>
    ''' Only informs the watcher. DialogResult is not set here, so ShowDialog does not return True,
    ''' and the Edit functions treat that as a cancel and leave the caller's object unchanged.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
    End Sub

    ''' <summary>
    ''' Set by each Edit function before the window is shown. The change is announced only when the
    ''' value actually differs.
    ''' </summary>
    Public Property ExportType As StationExportTypeEnum
        Get
            Return _ExportType
        End Get
        Set(value As StationExportTypeEnum)
            If _ExportType.Equals(value) Then Return
            _ExportType = value
            NotifyPropertyChanged(NameOf(ExportType))
        End Set
    End Property

    Private _ExportType As StationExportTypeEnum

    Public Property Settings As IStationExportSettings
        Get
            Return _Settings
        End Get
        Set(value As IStationExportSettings)
            ' When nothing has been assigned yet, the new value is always accepted. Otherwise it
            ' is accepted only when Equals reports a difference.
            If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                _Settings = value
                ' A new export has Reference 0. If it has no description, it gets the descriptive
                ' text of its export type as a default. An existing export keeps its blank
                ' description, and the OK check will then reject it.
                If _Settings IsNot Nothing AndAlso String.IsNullOrWhiteSpace(_Settings.Description) AndAlso _Settings.Reference = 0 Then
                    _Settings.Description = EnumDescription(_Settings.ExportType)
                End If
                ' The typed views and feature flags named below are computed from _Settings, so
                ' they have to be announced here. Without these calls, bindings would keep showing
                ' values based on the previous settings object.
                NotifyPropertyChanged(NameOf(Settings))
                NotifyPropertyChanged(NameOf(MyriadDatabaseStationExportSettings))
                NotifyPropertyChanged(NameOf(MyriadMainLogFileSettings))
                NotifyPropertyChanged(NameOf(EncoDADSettings))
                NotifyPropertyChanged(NameOf(NexgenSettings))
                NotifyPropertyChanged(NameOf(PlayItLiveSettings))
                NotifyPropertyChanged(NameOf(PlayoutONESettings))
                NotifyPropertyChanged(NameOf(PlayoutONETrafficSettings))
                NotifyPropertyChanged(NameOf(HasLogExportFileLocations))
                NotifyPropertyChanged(NameOf(LogExportSupportsUtc))
            End If
        End Set
    End Property

    Private _Settings As IStationExportSettings

    ''' <summary>
    ''' Each typed view uses TryCast on the current settings. It returns the same object when its
    ''' type matches and Nothing otherwise, so only the view that matches the export type is
    ''' non-null.
    ''' </summary>
    Public ReadOnly Property MyriadMainLogFileSettings As MyriadMainLogFileStationExportSettings
        Get
            Return TryCast(_Settings, MyriadMainLogFileStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property EncoDADSettings As EncoDADStationExportSettings
        Get
            Return TryCast(_Settings, EncoDADStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property GenericTextSettings As GenericTextStationExportSettings
        Get
            Return TryCast(_Settings, GenericTextStationExportSettings)
        End Get
    End Property



    Public ReadOnly Property NexgenSettings As NexgenStationExportSettings
        Get
            Return TryCast(_Settings, NexgenStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property PlayItLiveSettings As PlayItLiveStationExportSettings
        Get
            Return TryCast(_Settings, PlayItLiveStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property PlayoutONESettings As PlayoutONEStationExportSettings
        Get
            Return TryCast(_Settings, PlayoutONEStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property PlayoutONETrafficSettings As PlayoutONETrafficStationExportSettings
        Get
            Return TryCast(_Settings, PlayoutONETrafficStationExportSettings)
        End Get
    End Property

    Public ReadOnly Property MyriadDatabaseStationExportSettings As MyriadDatabaseStationExportSettings
        Get
            Return TryCast(_Settings, MyriadDatabaseStationExportSettings)
        End Get
    End Property

    ''' <summary>
    ''' Returns False when no settings are assigned. Otherwise it reports the
    ''' HasLogExportFileLocations flag of SupportedFeatures. OkButton_Click uses it to decide
    ''' whether to run the FTP and local folder checks.
    ''' </summary>
    Public ReadOnly Property HasLogExportFileLocations As Boolean
        Get
            Return (_Settings IsNot Nothing AndAlso _Settings.SupportedFeatures.HasFlag(StationExportSupportedFeaturesFlags.HasLogExportFileLocations))
        End Get
    End Property

    ''' <summary>
    ''' Reads the LogExportSupportsUtc flag in the same way and is False when no settings are
    ''' assigned. It is announced whenever Settings changes.
    ''' </summary>
    Public ReadOnly Property LogExportSupportsUtc As Boolean
        Get
            Return (_Settings IsNot Nothing AndAlso _Settings.SupportedFeatures.HasFlag(StationExportSupportedFeaturesFlags.LogExportSupportsUtc))
        End Get
    End Property

    Private _LocalProfiles As List(Of ProfileDescription)

    ''' <summary>
    ''' Loads the local profiles the first time the property is read. On that first read, a Myriad
    ''' database export with a blank ProfileName is given the first profile's name. An empty or null
    ''' list leaves the name as Nothing, because of the ?. operators.
    ''' </summary>
    Public ReadOnly Property LocalProfiles As List(Of ProfileDescription)
        Get
            If _LocalProfiles Is Nothing Then
                ' EditMyriadDatabaseStationSettings fills _LocalProfiles directly. In that case
                ' this branch, and the default-profile step in it, does not run on later reads.
                _LocalProfiles = ReadAllProfiles(ProfileDescription.LocationTypeFlags.Local)
                If MyriadDatabaseStationExportSettings IsNot Nothing AndAlso String.IsNullOrWhiteSpace(MyriadDatabaseStationExportSettings.ProfileName) Then
                    MyriadDatabaseStationExportSettings.ProfileName = _LocalProfiles?.FirstOrDefault?.ProfileName
                End If
            End If
            Return _LocalProfiles
        End Get
    End Property

    Private _LocalDatabases As List(Of DatabaseDescription)

    Public Property LocalDatabases As List(Of DatabaseDescription)
        Get
            Return _LocalDatabases
        End Get
        Set(value As List(Of DatabaseDescription))
            ' List equality here is reference equality. A list freshly read from the database
            ' therefore always counts as a change and raises the notification, even when its
            ' contents match the old list.
            If _LocalDatabases Is Nothing OrElse Not _LocalDatabases.Equals(value) Then
                _LocalDatabases = value
                NotifyPropertyChanged(NameOf(LocalDatabases))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposed as a command so the refresh can be bound. It runs RefreshDatabases, which takes no
    ''' parameter.
    ''' </summary>
    Private ReadOnly _RefreshLocalDatabasesCommand As New DelegateCommand(AddressOf RefreshDatabases)
    Public ReadOnly Property RefreshLocalDatabasesCommand As DelegateCommand
        Get
            Return _RefreshLocalDatabasesCommand
        End Get
    End Property

    Private Sub RefreshDatabases()
        ' Uses the profile currently chosen in the edited settings. For any export type other than
        ' a Myriad database export, this is Nothing, and the load below does nothing.
        Dim loadProfile = MyriadDatabaseStationExportSettings?.ProfileName
        LoadDatabasesFromProfile(loadProfile)
    End Sub

    ''' <summary>
    ''' Does nothing when the profile name is blank. Otherwise it loads the profile's shared
    ''' settings and uses that profile's SQL connection string to list the Myriad media databases.
    ''' </summary>
    Private Sub LoadDatabasesFromProfile(loadProfile As String)
        If Not String.IsNullOrWhiteSpace(loadProfile) Then
            Using cursorWait As New WaitCursor
                Dim LoadSettings As New SharedSettings
                ' If loading the profile does not succeed, the method returns and LocalDatabases
                ' keeps its previous value. Leaving the Using block this way still disposes the
                ' wait cursor.
                Dim loadResult As SharedSettings.LoadSettingsResultEnum = LoadSettings.LoadProfile(loadProfile, False, SharedSettings.LoadProfileReportingLevelFlags.All)
                If loadResult <> SharedSettings.LoadSettingsResultEnum.Success Then Exit Sub
                Try
                    LocalDatabases = ReadAllDatabaseDescriptions(LoadSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.MyriadMediaDatabase, 0, False)
                    ' A blank DatabaseName is set to the first database found, or to Nothing if
                    ' the list is empty. This applies only while the current settings are a Myriad
                    ' database export.
                    If MyriadDatabaseStationExportSettings IsNot Nothing AndAlso String.IsNullOrWhiteSpace(MyriadDatabaseStationExportSettings.DatabaseName) Then
                        MyriadDatabaseStationExportSettings.DatabaseName = LocalDatabases?.FirstOrDefault?.DBName
                    End If
                Catch ex As Exception
                    ' The cursor override is turned off before the error is reported. The
                    ' exception is handled here and not passed on, so the caller continues with
                    ' LocalDatabases left as it was before the call.
                    cursorWait.DisableCursorOverride = True
                    ReportError(DatabaseResources.ReadingTheListOfAvailableDatabasesFromTheProfileErrorText, ex, False, False)
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Profiles and databases are loaded before Settings is assigned. The editing therefore works
    ''' on a JSON copy, and on OK exactly five fields are copied back: profile, database, station
    ''' ID, description and enabled state.
    ''' </summary>
    Public Function EditMyriadDatabaseStationSettings(ByRef exportSettings As MyriadDatabaseStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.MyriadDatabase
        ' The JSON round trip gives a separate copy, so edits made in the window reach the
        ' caller's object only through the copy-back after OK. A member that Newtonsoft does not
        ' serialize comes back with its default value in the copy.
        Dim editSettings As MyriadDatabaseStationExportSettings = JsonConvert.DeserializeObject(Of MyriadDatabaseStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        _LocalProfiles = ReadAllProfiles(ProfileDescription.LocationTypeFlags.Local)
        ' When this runs, Settings does not yet hold editSettings. The default database step
        ' inside LoadDatabasesFromProfile therefore applies to whatever settings were assigned
        ' before, not to this copy.
        LoadDatabasesFromProfile(editSettings.ProfileName)
        Settings = editSettings
        ' GetValueOrDefault treats a Nothing result from ShowDialog as False. Close is called on
        ' both paths after the modal dialog has returned.
        If ShowDialog.GetValueOrDefault Then
            exportSettings.ProfileName = editSettings.ProfileName
            exportSettings.DatabaseName = editSettings.DatabaseName
            exportSettings.StationId = editSettings.StationId
            exportSettings.Description = editSettings.Description
            exportSettings.IsEnabled = editSettings.IsEnabled
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Follows the same copy, show and copy-back pattern that the remaining Edit functions repeat,
    ''' each for its own settings type.
    ''' </summary>
    Public Function EditMyriadMainLogFileSettings(ByRef exportSettings As MyriadMainLogFileStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.MyriadMainLogFile
        Dim editSettings As MyriadMainLogFileStationExportSettings = JsonConvert.DeserializeObject(Of MyriadMainLogFileStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        ' Points the window's LogFilesLocation at the same object that the copy holds. Edits made
        ' through either property therefore land in editSettings.
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            ' Description and the enabled state are copied one by one. All other settings travel
            ' through the settings string, which is produced by the copy and read back into the
            ' caller's object.
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Advert log exports use the same flow as the main log file. Only the settings type and the
    ''' export type differ.
    ''' </summary>
    Public Function EditMyriadAdvertLogFileSettings(ByRef exportSettings As MyriadAdvertLogFileStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.MyriadAdvertLogFile
        Dim editSettings As MyriadAdvertLogFileStationExportSettings = JsonConvert.DeserializeObject(Of MyriadAdvertLogFileStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    Public Function EditEncoDADSettings(ByRef exportSettings As EncoDADStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.EncoDAD
        Dim editSettings As EncoDADStationExportSettings = JsonConvert.DeserializeObject(Of EncoDADStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function


    ''' <summary>
    ''' The flow is the same as for the other log exports. The WideOrbit AFR copy carries its own
    ''' LogFilesLocation object.
    ''' </summary>
    Public Function EditWideOrbitAfrSettings(ByRef exportSettings As WideOrbitAfrStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.WideOrbitAfr
        Dim editSettings As WideOrbitAfrStationExportSettings = JsonConvert.DeserializeObject(Of WideOrbitAfrStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    Public Function EditmAirListPlaylistSettings(ByRef exportSettings As mAirListPlaylistStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.mAirListPlaylist
        Dim editSettings As mAirListPlaylistStationExportSettings = JsonConvert.DeserializeObject(Of mAirListPlaylistStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' ExportType is taken from the caller's settings and is not fixed, because the generic text
    ''' variants share this one function.
    ''' </summary>
    Public Function EditGenericTextSettings(ByRef exportSettings As GenericTextStationExportSettings) As Boolean

        ExportType = exportSettings.ExportType
        Dim editSettings As GenericTextStationExportSettings
        ' The copy is deserialized as the caller's concrete subtype, so the clone keeps that type.
        ' If it were read as the base type, the derived members would be lost, and so would the
        ' type that the TypeOf tests and the views rely on. The tests run in order and the first
        ' one that matches wins.
        If TypeOf exportSettings Is GenericTextPipeStationExportSettings Then
            editSettings = JsonConvert.DeserializeObject(Of GenericTextPipeStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        ElseIf TypeOf exportSettings Is GenericTextMediaFieldOnlyStationExportSettings Then
            editSettings = JsonConvert.DeserializeObject(Of GenericTextMediaFieldOnlyStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        ElseIf TypeOf exportSettings Is GenericTextTsvStationExportSettings Then
            editSettings = JsonConvert.DeserializeObject(Of GenericTextTsvStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        ElseIf TypeOf exportSettings Is GenericTextCsvStationExportSettings Then
            editSettings = JsonConvert.DeserializeObject(Of GenericTextCsvStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        ElseIf TypeOf exportSettings Is GenericTextIxdeLinStationExportSettings Then
            editSettings = JsonConvert.DeserializeObject(Of GenericTextIxdeLinStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Else
            ' This fallback is used when the object matches none of the listed subtypes. The copy
            ' is then made as the base generic text type.
            editSettings = JsonConvert.DeserializeObject(Of GenericTextStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        End If
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    Public Function EditNexgenSettings(ByRef exportSettings As NexgenStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.Nexgen
        Dim editSettings As NexgenStationExportSettings = JsonConvert.DeserializeObject(Of NexgenStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    Public Function EditPlayItLiveSettings(ByRef exportSettings As PlayItLiveStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.PlayItLive
        Dim editSettings As PlayItLiveStationExportSettings = JsonConvert.DeserializeObject(Of PlayItLiveStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' The settings type is qualified with the StationPlaylist namespace, which is not among the
    ''' imports at the top of the file.
    ''' </summary>
    Public Function EditStationPlaylistSettings(ByRef exportSettings As StationPlaylist.StationPlaylistStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.StationPlaylist
        Dim editSettings As StationPlaylist.StationPlaylistStationExportSettings = JsonConvert.DeserializeObject(Of StationPlaylist.StationPlaylistStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    Public Function EditPlayoutONESettings(ByRef exportSettings As PlayoutONEStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.PlayoutONE
        Dim editSettings As PlayoutONEStationExportSettings = JsonConvert.DeserializeObject(Of PlayoutONEStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' PlayoutONE Traffic uses its own settings type and export type. The PlayoutONETrafficSettings
    ''' view is non-null only for this path.
    ''' </summary>
    Public Function EditPlayoutONETrafficSettings(ByRef exportSettings As PlayoutONETrafficStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.PlayoutONETraffic
        Dim editSettings As PlayoutONETrafficStationExportSettings = JsonConvert.DeserializeObject(Of PlayoutONETrafficStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function


    ''' <summary>
    ''' The RCS Zetta ASCII export follows the same pattern. Its settings string carries every field
    ''' except description and enabled.
    ''' </summary>
    Public Function EditRcsZettaAsciiConSettings(ByRef exportSettings As RcsZettaAsciiConStationExportSettings) As Boolean

        ExportType = StationExportTypeEnum.RcsZettaAsciiCon
        Dim editSettings As RcsZettaAsciiConStationExportSettings = JsonConvert.DeserializeObject(Of RcsZettaAsciiConStationExportSettings)(JsonConvert.SerializeObject(exportSettings))
        Settings = editSettings
        LogFilesLocation = editSettings.LogFilesLocation
        If ShowDialog.GetValueOrDefault Then
            exportSettings.Description = Settings.Description
            exportSettings.IsEnabled = Settings.IsEnabled
            exportSettings.SetFromSettingsString(Settings.GetSettingsString)
            Close()
            Return True
        Else
            Close()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Holds the location object of the settings copy being edited, which each log-export Edit
    ''' function assigns. The change is announced only when the value is new or differs according to
    ''' Equals.
    ''' </summary>
    Public Property LogFilesLocation As LogFilesLocation
        Get

            Return _LogFilesLocation
        End Get
        Set(value As LogFilesLocation)
            If _LogFilesLocation Is Nothing OrElse Not _LogFilesLocation.Equals(value) Then
                _LogFilesLocation = value
                NotifyPropertyChanged(NameOf(LogFilesLocation))
            End If
        End Set
    End Property
    Private _LogFilesLocation As LogFilesLocation
End Class
End Namespace
