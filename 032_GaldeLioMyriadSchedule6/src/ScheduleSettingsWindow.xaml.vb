' A WPF dialog that edits the schedule settings and shared settings of one named profile, plus the
' multi-profile switch, the station list and two debug values. The constructor loads both settings
' objects, fills in a default data folder and SQL server, and starts reading stations from the
' startup database. The database and station commands change the schedule settings in place and
' refresh the station list and caption. The OK handler runs a chain of checks; any failure shows a
' message and leaves the dialog open. Only when every check passes and both profiles save are the
' debug values written to the registry and the dialog closed.
Imports System.Windows
Imports System.Windows.Markup
Imports System.Threading
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.MultiStation
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.ComponentModel
Imports Prism.Commands
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports DatabaseResources = GaldeLio.MyriadSchedule6.My.Resources.DatabaseResources
Imports PlayoutStringResources = GaldeLio.MyriadSchedule6.My.Resources.PlayoutStringResources
Imports GeneralResources = GaldeLio.MyriadSchedule6.My.Resources.GeneralResources

Partial Class ScheduleSettingsWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler _
        Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass NameOf(...), so a renamed property still raises the name its bindings expect.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' OK uses MaximumNumberQae from here as the upper bound on how many main stations may be
    ''' selected.
    ''' </summary>
    Public ReadOnly Property AllowedFeatures As Application.AllowedFeaturesClass
        Get
            Return My.Application.AllowedFeatures
        End Get
    End Property

    ''' <summary>
    ''' Typed as Object, so the later UserClickedOk and UserClickedCancel calls are resolved at run
    ''' time rather than checked when compiled.
    ''' </summary>
    Private ReadOnly _WindowWatcher As Object = New WindowWatcher(Me)

    Private _ScheduleSettings As ScheduleSettings
    Public Property ScheduleSettings As ScheduleSettings
        Get
            Return _ScheduleSettings
        End Get
        Set(value As ScheduleSettings)
            ' Replaces and notifies when no value was held yet or the new one differs by Equals;
            ' assigning an equal object raises nothing.
            If _ScheduleSettings Is Nothing OrElse Not _ScheduleSettings.Equals(value) Then
                _ScheduleSettings = value
                NotifyPropertyChanged(NameOf(ScheduleSettings))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not notifying the property changed so a multi-way binding can't cause a loop. It's all manually updated.
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _SharedSettings As SharedSettings

    Public Property SharedSettings As SharedSettings
        Get
            Return _SharedSettings
        End Get
        Private Set(value As SharedSettings)
            ' The setter is private and only the constructor assigns it, so the window keeps one
            ' SharedSettings instance, and its TestingSqlServerConnection handler stays attached,
            ' for its whole life.
            If _SharedSettings Is Nothing OrElse Not _SharedSettings.Equals(value) Then
                _SharedSettings = value
                NotifyPropertyChanged(NameOf(SharedSettings))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns OK and Cancel off while a connection test runs and back on when it ends, so the dialog
    ''' can't be saved or dismissed mid-test. Dispatcher.InvokeAsync puts the button changes on the
    ''' UI thread whichever thread raised the event.
    ''' </summary>
    Private Sub _SharedSettings_TestingSqlServerConnection(sender As SharedSettings, isTesting As Boolean) Handles _SharedSettings.TestingSqlServerConnection
        Dispatcher.InvokeAsync(Sub()
                                   OkButton.IsEnabled = Not isTesting
                                   CancelButton.IsEnabled = Not isTesting
                               End Sub)
    End Sub

    Private _DebugMode As DebugModeEnum
    Public Property DebugMode As DebugModeEnum
        Get
            Return _DebugMode
        End Get
        Set(value As DebugModeEnum)
            If Not _DebugMode.Equals(value) Then
                _DebugMode = value
                NotifyPropertyChanged(NameOf(DebugMode))
            End If
        End Set
    End Property

    Private _DebugAsynchronousWriteMode As Boolean
    Public Property DebugAsynchronousWriteMode As Boolean
        Get
            Return _DebugAsynchronousWriteMode
        End Get
        Set(value As Boolean)
            If Not _DebugAsynchronousWriteMode.Equals(value) Then
                _DebugAsynchronousWriteMode = value
                NotifyPropertyChanged(NameOf(DebugAsynchronousWriteMode))
            End If
        End Set
    End Property

    Private _ProfileList As List(Of ProfileDescription)
    Public ReadOnly Property ProfileList As List(Of ProfileDescription)
        Get
            ' Reads local and SQL profiles on first access and caches the list for the life of the
            ' window; later reads return the same list.
            If _ProfileList Is Nothing Then
                _ProfileList = Profiles.ReadAllProfiles(ProfileDescription.LocationTypeFlags.Local Or ProfileDescription.LocationTypeFlags.SQL)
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
    ''' Opens the profile window for editing local and SQL profiles, with no OK/Cancel buttons and
    ''' no profile preselected.
    ''' </summary>
    Private Sub EditProfiles()
        Dim params As New SelectProfileParams With {.AllowEditing = True, .ShowOkCancelButtons = False, .SelectedProfileName = ""}
        SelectProfileWindow.Show(Me, ProfileDescription.LocationTypeFlags.Local Or ProfileDescription.LocationTypeFlags.SQL, DatabaseResources.EditProfilesText, params)
    End Sub

    Public Sub New(ByVal profileName As String, Optional ByRef flags As DisplaySettingsFlags = DisplaySettingsFlags.Normal)
        InitializeComponent()

        ' Both settings objects must be assigned before ReadStationsAsync below, since it reads
        ' the connection string from one and the startup database from the other.
        Dim newScheduleSettings As New ScheduleSettings
        'This loads them into the static location, keeping a copy of the original values in case of a cancel
        newScheduleSettings.LoadProfile(profileName, True)
        Me.ScheduleSettings = newScheduleSettings

        'Create a copy of the shared settings that we can alter
        Dim newSharedSettings As New SharedSettings
        ' Only errors are reported while loading here; OK later validates with every reporting
        ' level.
        newSharedSettings.LoadProfile(profileName, True, SharedSettings.LoadProfileReportingLevelFlags.Errors)
        Me.SharedSettings = newSharedSettings

        With Me.SharedSettings.FileLocations
            ' An empty or whitespace-only data folder is replaced by the location
            ' MediaEngCoreShared finds.
            If String.IsNullOrWhiteSpace(.Data) Then
                .Data = MyriadMediaEngineCore6.MediaEngCoreShared.FindDataLocation(False)
            End If

            With .SqlConnectionSettings
                ' With no server set, the connection defaults to Standard mode on the instance
                ' "localhost\SQLExpress". UpdateConnectionString rebuilds the string so the
                ' station read and the later connection test use the new server.
                If .ServerNameInstance = "" Then
                    .SettingsMode = SqlConnectionSettings.SettingsModeEnum.Standard
                    .ServerNameInstance = "localhost" & "\" & "SQLExpress"
                    .UpdateConnectionString()
                End If
            End With
        End With

        ' An Async Sub that the constructor does not wait on, so Stations and StationName fill in
        ' after the window appears.
        ReadStationsAsync()

        MultiProfilesEnabledCheckbox.IsChecked = Profiles.IsMultiProfilesEnabled

        ' Copied into window properties; on OK they go to the registry, not back through
        ' SharedSettings.
        Me.DebugMode = SharedSettings.DebugMode
        Me.DebugAsynchronousWriteMode = SharedSettings.DebugAsynchronousWriteMode
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Runs once the window's native handle exists, and only under the dark theme.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub Me_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Bindings otherwise format numbers and dates as en-US; this uses the current thread
        ' culture instead.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click
        With _ScheduleSettings
            ' A startup database is required when it is auto-opened or when multi-station mode is
            ' on.
            If (.Startup.AutoOpenDatabase Or .MultiStationEnabled) And .Startup.InitialDatabase = "" Then
                MessageBox.Show(DatabaseResources.NeedToSelectDatabaseToOpenWhenMyriadStartsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            If .MultiStationEnabled Then
                ' Only selected main stations count. For example, with a limit of 2 and three
                ' selected, the message is formatted with 3 and 2 and saving stops.
                Dim selectedStationCount = (From s In Me.Stations Where s.IsSelected AndAlso s.StationInfo.StationType = StationInfo.StationTypeEnum.MainStation)
                Dim count = selectedStationCount.Count
                Select Case count
                    Case = 0
                        MessageBox.Show(PlayoutStringResources.InMultiStationModeMustSelectAtLeastOneStationToOpenText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub
                    Case > AllowedFeatures.MaximumNumberQae
                        MessageBox.Show(String.Format(PlayoutStringResources.SelectedStationCountExceedsLicenseText, count, AllowedFeatures.MaximumNumberQae), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub
                End Select
            End If
            ' The stored station list is rebuilt from the window's list, ordered by StationId,
            ' even when multi-station mode is off. If the database could not be read, Stations is
            ' empty and the stored list ends up empty. A later OK clears and rebuilds it again, so
            ' repeated attempts don't duplicate entries.
            With .MultiStation
                'First clear out any in the current settings, as they'll all be re-added if they are selected in the scheduler
                .Stations.Clear()

                If Me.Stations.Count > 0 Then
                    'Add each of the selected stations
                    For Each stationSettings In (From s In Me.Stations Order By s.StationInfo.StationId)
                        If stationSettings.IsSelected Then
                            .Stations.Add(stationSettings.Settings)
                        End If
                    Next
                End If
            End With
        End With

        With _SharedSettings
            With .FileLocations

                ' A failed test blocks saving. While it runs, the TestingSqlServerConnection
                ' handler keeps OK and Cancel disabled.
                If Not .SqlConnectionSettings.TestServerConnection(10, False) Then
                    'otherwise you'll be able to save settings without the ability to test the connection...
                    MessageBox.Show(String.Format(DatabaseResources.MyriadCouldNotConnectToSQLServerValueText, .SqlConnectionSettings.Description), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                    Exit Sub
                End If


                ' An empty or badly formed data folder stops saving. A well-formed folder that is
                ' missing prompts to create it, with No as the default. Answering No, or a failed
                ' CreateDirectory, also stops saving.
                Select Case CheckDirectoryIsValid(.Data, True, True)
                    Case CheckDirectoryResultsEnum.IsEmpty
                        MessageBox.Show(DatabaseResources.MustSpecifyLocationForDataFilesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub

                    Case CheckDirectoryResultsEnum.InvalidPath
                        MessageBox.Show(DatabaseResources.MustStartDataLocationWithNetworkPathOrDriveLetterText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub

                    Case CheckDirectoryResultsEnum.ValidButMissing
                        If MessageBox.Show(String.Format(DatabaseResources.DataFileLocationValueDoesNotExistCreateItPromptText, .Data), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No _
                            OrElse Not SharedMethods.CreateDirectory(.Data, False) Then Exit Sub
                End Select

                'logging data files must be stored on a local drive only and not a network drive
                If .IsLocalCacheEnabled Then
                    'Check local cache data files folder
                    If String.IsNullOrWhiteSpace(.LocalCache) Then
                        MessageBox.Show(DatabaseResources.MustSpecifyLocationForLocalCacheDataFilesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub
                    End If

                    ' The trimmed path is stored back, so the saved profile keeps the trimmed
                    ' form.
                    .LocalCache = .LocalCache.Trim

                    'If it is no more than 3 characters in length it means it is just 'X:\' so no sense checking it.
                    If .LocalCache.Length > 3 AndAlso .LocalCache.Substring(1, 2) = ":\" Then
                        'It is a local drive
                    Else
                        ' Reached when the path has three characters or fewer, or characters two
                        ' and three are not ":\". For example, "C:\" and "\\server\share" are
                        ' refused, while "D:\Cache" passes on to the directory check.
                        MessageBox.Show(DatabaseResources.LocalCacheDataLocationMustBeSubfolderOnLocalDriveText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub
                    End If

                    ' The same three outcomes as the data folder check, with messages specific to
                    ' the local cache.
                    Select Case CheckDirectoryIsValid(.LocalCache, True, True)
                        Case CheckDirectoryResultsEnum.IsEmpty
                            MessageBox.Show(DatabaseResources.MustSpecifyLocationForLocalCacheDataFilesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                            Exit Sub

                        Case CheckDirectoryResultsEnum.InvalidPath
                            MessageBox.Show(DatabaseResources.LocalCacheDataLocationMustBeFolderOnALocalDriveText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                            Exit Sub

                        Case CheckDirectoryResultsEnum.ValidButMissing
                            If MessageBox.Show(String.Format(DatabaseResources.LocalCacheDataFileLocationValueDoesNotExistCreateItPromptText, .LocalCache), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No _
                                OrElse Not SharedMethods.CreateDirectory(.LocalCache, False) Then Exit Sub

                    End Select
                End If

            End With

            ' Only Failed or Cancelled stops saving; any other result continues.
            Select Case .ValidateSettings(SharedSettings.LoadProfileReportingLevelFlags.All, False)
                Case SharedSettings.LoadSettingsResultEnum.Failed, SharedSettings.LoadSettingsResultEnum.Cancelled
                    Exit Sub
            End Select
        End With

        ' Written before the profiles are saved, so this flag is kept even if a save below fails.
        Profiles.IsMultiProfilesEnabled = MultiProfilesEnabledCheckbox.IsChecked.Value

        ' AndAlso means the shared settings are saved only after the schedule settings save
        ' succeeds. Registry writes and closing need both to succeed.
        If _ScheduleSettings.SaveProfile() AndAlso _SharedSettings.SaveProfile() Then
            ' Both values go under HKEY_LOCAL_MACHINE\SOFTWARE\GaldeLio: DebugMode as its enum
            ' number (0, 5 or 10), and the write-mode flag as 1 or 0.
            BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio", "DebugMode", CInt(Me.DebugMode), 0L)
            BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio", "DebugAsynchronousWriteMode", If(Me.DebugAsynchronousWriteMode, 1, 0), -1000L)
            _WindowWatcher.UserClickedOk()
            ' Setting DialogResult closes a window opened with ShowDialog and returns True to the
            ' caller.
            DialogResult = True
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click
        ' Nothing is saved here; only the watcher is told of the cancel.
        _WindowWatcher.UserClickedCancel()
    End Sub

    Private ReadOnly _SelectDatabaseCommand As New DelegateCommand(AddressOf SelectDatabaseAsync)
    Public ReadOnly Property SelectDatabaseCommand As DelegateCommand
        Get
            Return _SelectDatabaseCommand
        End Get
    End Property

    Private ReadOnly _SelectStationCommand As New DelegateCommand(AddressOf SelectStationAsync)
    Public ReadOnly Property SelectStationCommand As DelegateCommand
        Get
            Return _SelectStationCommand
        End Get
    End Property

    Private ReadOnly _Stations As New ObservableCollection(Of SelectedStationInfo)
    Public ReadOnly Property Stations As ObservableCollection(Of SelectedStationInfo)
        Get
            Return _Stations
        End Get
    End Property

    ''' <summary>
    ''' Shows the unknown text when no stations are loaded. Otherwise it looks up the startup
    ''' station ID; if station 7 is not in the list, the caption is the ID-not-found text formatted
    ''' with 7.
    ''' </summary>
    Private Sub UpdateStationName()
        If Stations Is Nothing OrElse Stations.Count = 0 Then
            Me.StationName = GeneralResources.UnknownParenthesesText
        Else
            With ScheduleSettings.Startup
                Dim startupStationId = .InitialStationId
                Dim selectedStation = (From s In Stations Where s.StationInfo.StationId = startupStationId).FirstOrDefault

                If selectedStation Is Nothing Then
                    Me.StationName = String.Format(DatabaseResources.IDNotFoundParenthesesText, startupStationId)
                Else
                    Me.StationName = selectedStation.Caption
                End If
            End With
        End If
    End Sub

    Private _StationName As String
    Public Property StationName As String
        Get
            Return _StationName
        End Get
        Set(value As String)
            ' Ordinal string Equals, so a change of case alone still counts as a change and
            ' notifies.
            If _StationName Is Nothing OrElse Not _StationName.Equals(value) Then
                _StationName = value
                NotifyPropertyChanged(NameOf(StationName))
            End If
        End Set
    End Property

    Private ReadOnly _OpenUrlCommand As New DelegateCommand(Of Object)(AddressOf OpenUrl, AddressOf CanOpenUrl)
    Public ReadOnly Property OpenUrlCommand As DelegateCommand(Of Object)
        Get
            Return _OpenUrlCommand
        End Get
    End Property

    ''' <summary>
    ''' Hands the value to Process.Start and swallows any exception, so a bad or unopenable link
    ''' does nothing.
    ''' </summary>
    Private Sub OpenUrl(url As Object)
        Try
            Global.System.Diagnostics.Process.Start(url)
        Catch ex As System.Exception
            ' do nothing, just catch for your JIC
        End Try
    End Sub

    ''' <summary>
    ''' The command is never disabled.
    ''' </summary>
    Private Function CanOpenUrl(url As Object) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The picker opens with the current startup database preselected; an empty result leaves
    ''' everything unchanged. The chosen database is opened and closed straight away under a wait
    ''' cursor, and only its closing depends on the open succeeding. The station list is then
    ''' reloaded either way.
    ''' </summary>
    Private Async Sub SelectDatabaseAsync()
        Dim params As New SelectDatabaseParams With {.SelectedDatabase = _ScheduleSettings.Startup.InitialDatabase, .AllowEditing = True}
        Dim databaseName = SelectDatabaseWindow.Show(Me, _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.MyriadPlayout, "Select database", params)
        If databaseName <> "" Then
            _ScheduleSettings.Startup.InitialDatabase = databaseName
            Using New WaitCursor
                With New MyriadDatabase(Nothing, _SharedSettings.FileLocations, Nothing)
                    If Await .OpenDatabaseAsync(_ScheduleSettings.Startup.InitialDatabase, _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, New OpenDatabaseParams(True, False)) Then
                        .CloseDatabase()
                    End If
                End With
            End Using
            ReadStationsAsync()
        End If
    End Sub

    Private Async Sub SelectStationAsync()
        Dim stationId = _ScheduleSettings.Startup.InitialStationId
        ' In VB, Nothing compares equal to "", so a missing connection string or database fails
        ' these tests and the warning is shown. And evaluates both sides, which is harmless here.
        If _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString > "" And _ScheduleSettings.Startup.InitialDatabase > "" Then
            Using cursor As New WaitCursor
                Dim db As New MyriadDatabase(Nothing, _SharedSettings.FileLocations, Nothing)
                If Await db.OpenDatabaseAsync(_ScheduleSettings.Startup.InitialDatabase, _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, New OpenDatabaseParams(True, False)) Then
                    Dim params As New SelectStationWindow.SelectStationParams With {.SelectedStationId = stationId, .ShowOnAirInformation = (_ScheduleSettings.OnAirControl.ControlMode = ControlModeEnum.Networked)}
                    ' The cursor override is off only while the station picker is open and is
                    ' restored before the database is closed.
                    cursor.DisableCursorOverride = True
                    stationId = SelectStationWindow.Show(Me, db, StationInfo.StationTypeEnum.MainStation, params)
                    ' A negative ID means nothing was chosen and the stored startup station stays
                    ' as it was.
                    If stationId >= 0 Then
                        _ScheduleSettings.Startup.InitialStationId = stationId
                        UpdateStationName()
                    End If
                    cursor.DisableCursorOverride = False
                    db.CloseDatabase()
                End If
            End Using
        Else
            MessageBox.Show(DatabaseResources.MustEnterDatabaseConfigurationAndSelectDatabaseToOpenText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Stations from the startup database. Each path that cannot open the database ends at
    ''' the reset below with an empty list and an empty caption.
    ''' </summary>
    Private Async Sub ReadStationsAsync()
        Stations.Clear()
        If _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString > "" And _ScheduleSettings.Startup.InitialDatabase > "" Then
            With New MyriadDatabase(Nothing, _SharedSettings.FileLocations, Nothing)
                If Await .OpenDatabaseAsync(_ScheduleSettings.Startup.InitialDatabase, _SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, New OpenDatabaseParams(False, False)) Then
                    Dim stationInfos = Await .ReadStationInfosAsync(Nothing, True, False)
                    If stationInfos IsNot Nothing Then
                        For Each info In stationInfos
                            Dim selectedStation As New SelectedStationInfo With {.StationInfo = info}
                            ' The new entry's settings carry the station's ID, so ticking it makes
                            ' OK store settings for the right station. Settings already in the
                            ' profile replace these below and start ticked.
                            selectedStation.Settings.StationId = info.StationId
                            Dim existingSettings = (From s In ScheduleSettings.MultiStation.Stations Where s.StationId = info.StationId).FirstOrDefault
                            If existingSettings IsNot Nothing Then
                                selectedStation.Settings = existingSettings
                                selectedStation.IsSelected = True
                            ElseIf info.StationId = 0 Then
                                selectedStation.Settings.MediaEngineMode = MediaEngineModeEnum.Local
                            Else
                                selectedStation.Settings.MediaEngineMode = MediaEngineModeEnum.Remote
                            End If
                            Stations.Add(selectedStation)
                        Next
                    End If
                    ' Runs even when ReadStationInfosAsync returned Nothing. The list is then
                    ' empty and the caption becomes the unknown text rather than "".
                    UpdateStationName()
                    .CloseDatabase()
                    ' Skips the reset below, which is only for the paths where the database was
                    ' not read.
                    Exit Sub
                End If
            End With
        End If
        Stations.Clear()
        StationName = ""
    End Sub


#Region " Debug Mode Setting, Optional Flags "
    ''' <summary>
    ''' These numbers are written to the registry as they stand, so changing them changes what is
    ''' stored.
    ''' </summary>
    Public Enum DebugModeEnum
        Off = 0
        Normal = 5
        Maximum = 10
    End Enum

    ''' <summary>
    ''' Marked Flags but defines only Normal (0), the constructor's default.
    ''' </summary>
    <Flags>
    Public Enum DisplaySettingsFlags
        Normal = 0
    End Enum
#End Region

End Class
