' Finishes the setup wizard by applying the user's choices to the directory and scheduling
' databases, then closing those databases. WriteFinalOptionsAsync can create a directory account
' for the current Windows login, saves playout settings and opens the scheduling database if it is
' not already open. It then either seeds a new database with settings, categorisation sets,
' station settings and an optional station export, or saves the data and SQL locations of an
' existing database to the profile. It returns False when account creation, playout settings or
' opening the database fails, while failures in initial setup, station settings, station export or
' the profile save are only shown as warnings. FinishSetupAsync writes the metrics choice to the
' registry when setup is complete and closes whichever databases are still held.
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadCore6
Imports System.IO
Imports Microsoft.Win32
Imports NetSparkle
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports GaldeLio.MyriadDatabaseCore6.ISODates
Imports GaldeLio.Metrics
Imports ___BRDebug
Imports ___BRGeneral

Partial Class SetupWizard
    Inherits Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Returns True once the chosen options are written, and False when a step that the later steps
    ''' depend on fails.
    ''' </summary>
    Private Async Function WriteFinalOptionsAsync(args As WizardNavigationArgs) As Task(Of Boolean)
        Dim profileName As String = Application.ProfileName

        'If product is non-admin, create a default user account folder in the database
        'Don't do this unless the account hasn't been created yet (side effect of running in debug)
        If Me.AutoCreateUserAccount AndAlso Not (Me._DidCreateUserAccount OrElse (Me._DirectoryDatabase IsNot Nothing)) Then
            Dim productInfo As New ProductInfo("SetupWizard", "SETUP", "Myriad Schedule v6", 10105)
            ' Once this is assigned, the guard above skips the whole block on any later call; a
            ' failed creation clears it below so that a retry runs the block again.
            Me._DirectoryDatabase = New DirectoryDatabase(productInfo)
            With Me._DirectoryDatabase
                .LoadProfile(profileName, True)
                ' The directory database uses the connection string the wizard collected, so the
                ' account is created on the server the user chose.
                .SqlConnectionSettings = New SqlConnectionSettings(Me.SQLConnectionSettings.ConnectionString)
            End With

            Try

                If Await (Task.Run(Async Function() As Task(Of Boolean)
                                       Return True
                                   End Function)) Then

                    Try
                        ' Creates a contact for the current Windows login, and only success sets
                        ' _DidCreateUserAccount.
                        Await (Me._DirectoryDatabase.CreateContactForWindowsLoginAsync(False))
                        Me._DidCreateUserAccount = True
                    Catch ex As Exception
                        Me._DirectoryDatabase = Nothing
                        ReportError(My.Resources.SetupWizardResources.CreatingANewAccountInTheSecurityDatabaseErrorText, ex, False)
                        ExitMethod2(DebugMode.Trace, "couldn't create user account")
                        ' Returning False here stops before any playout or scheduling settings are
                        ' written.
                        Return False
                    End Try

                Else
                    Return False
                End If

            Catch ex As Exception
                ' Any other failure in this block is only traced and is not shown to the user.
                ExitMethod2(DebugMode.Trace, "directory failure")
                Return False
            End Try
        End If

        ' Playout settings are saved before the scheduling database is touched, and a False result
        ' ends the method without opening it.
        If Not Me.SavePlayoutSettings() Then
            Return False
        End If

        ' A database that is already open is reused; otherwise it is opened here, and a failure
        ' shows a warning and returns False.
        If Me._MyriadDatabase Is Nothing Then
            If Not (Await Me.OpenMyriadDatabaseAsync()) Then
                MessageBox.Show("The Myriad database could not be opened", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                ExitMethod2(DebugMode.Trace, "OpenMyriadDatabase failed")
                Return False
            End If
        End If

        ' A new database is seeded with the wizard's choices, while for an existing one the Else
        ' branch only saves its locations to the profile.
        If Me.IsNewDatabase Then
            Dim initialDatabaseSettings As DatabaseSettings = Me._MyriadDatabase.DatabaseSettings

            initialDatabaseSettings.Media.EnhanceAlbumTitleVisibility = Me.EnhanceAlbumTitleVisibility
            initialDatabaseSettings.Media.EnablePerStationAttributes = Me.PerStationAttributes

            ' Enhanced scheduling is turned on for every new database, whatever the wizard
            ' choices.
            initialDatabaseSettings.Scheduling.EnhancedMode = True

            ' Third-party scheduling plays files first with a vault or nonlinear fallback,
            ' disables external linked file locations and requires unique external references;
            ' otherwise playout uses only vault or nonlinear media.
            If Me.ScheduleWithThirdParty Then
                Me._MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.FileBasedFirstThenVaultOrNonlinear

                Me._MyriadDatabase.DatabaseSettings.Media.ExternalLinkedFilesLocation = ExternalLinkedFilesLocationEnum.Disabled
                Me._MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions = True
                Me._MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique = True
                Me._MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport = False
            Else
                Me._MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.VaultOrNonlinearOnly
            End If

            ' No Try surrounds this write, so an exception here ends the method instead of being
            ' reported.
            Await DbCoreShared.WriteDatabaseSettingsAsync(Me._MyriadDatabase, Me._MyriadDatabase.DatabaseSettings)

            'run initial setup to set default song categorisation sets
            ' and create older categories
            Try
                Dim setupParams As New InitialDatabaseSetupParams()
                ' Picks the default song category sets; for example, the IxdeLin choice uses
                ' NaturalData sets and passes _IxdeLinConnectionStr for the import, while any
                ' value not listed falls through to a category text file from
                ' _Music1DatabaseFilename.
                Select Case Me.CategorisationSource
                    Case SetupWizardCategorisationSourceEnum.ReadOnly
                        setupParams.DefaultSongCategorySets = MyriadDatabase.DefaultSongCategorySets.ReadOnly
                    Case SetupWizardCategorisationSourceEnum.ReadWrite
                        setupParams.DefaultSongCategorySets = MyriadDatabase.DefaultSongCategorySets.ReadWrite
                    Case SetupWizardCategorisationSourceEnum.IxdeLin
                        setupParams.DefaultSongCategorySets = MyriadDatabase.DefaultSongCategorySets.NaturalData
                        setupParams.ImportIxdeLinConnectionString = Me._IxdeLinConnectionStr
                    Case Else
                        setupParams.DefaultSongCategorySets = MyriadDatabase.DefaultSongCategorySets.CategoryTextFile
                        setupParams.ImportCategoriesDatabaseFilename = Me._Music1DatabaseFilename
                End Select

                Dim runSetupResult As BooleanResult = Await Me._MyriadDatabase.RunInitialDatabaseSetupAsync(setupParams)
                ' A Nothing result or an empty message shows nothing; only a non-empty fail or
                ' exception message is shown, and the method carries on either way.
                If (runSetupResult?.FailOrExceptionMessage() > "") Then
                    MessageBox.Show(runSetupResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If
            Catch ex As Exception
                ' The exception is reported but not rethrown, so schedule defaults and station
                ' settings are still written.
                ReportError(My.Resources.SetupWizardResources.RunningInitialDatabaseSetupText, ex, False)
            End Try

            ' The second argument is true when either third-party scheduling or ScheduleProMode is
            ' set.
            Await Me._MyriadDatabase.ScheduleStorage.CheckCreateDefaultsAsync(0, Me._ScheduleWithThirdParty Or Me.IsScheduleProMode, False)
            ' The StationSettings of this shared playout log are changed below and then written
            ' back with WriteStationSettingsAsync.
            Dim playoutLog As MyriadLog = Me._MyriadDatabase.GetSharedPlayoutLog(0, False)

            'Enable time stretching by default
            playoutLog.StationSettings.AutoTrim.EnableTimeStretch = True

            playoutLog.StationSettings.MainLogs.IsImportEnabled = Me.ImportMainLogs
            playoutLog.StationSettings.Scheduling.ScheduleAdverts = Me.ScheduleAdverts
            playoutLog.StationSettings.AdvertLogs.IsImportEnabled = Me.ImportAdverts

            ' Enhanced album title visibility can only switch the album separation warning
            ' threshold on, never off.
            If Me.EnhanceAlbumTitleVisibility Then
                playoutLog.StationSettings.Scheduling.UseAlbumSepWarningThreshold = True
            End If

            ' A failed save is shown with the formatted message, and the station export and
            ' closing still go ahead.
            Dim saveStationSettingsResult As BooleanResult = Await DbCoreShared.WriteStationSettingsAsync(Me._MyriadDatabase, playoutLog.StationSettings, True)
            If (saveStationSettingsResult?.FailOrExceptionMessage() > "") Then
                MessageBox.Show(String.Format(My.Resources.SetupWizardResources.StationSettingsCouldNotBeSavedColonErrorText, saveStationSettingsResult.FailOrExceptionMessage()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If

            ' A station export is written only for third-party scheduling with an export chosen;
            ' the folder destination is filled in first only when the export type supports one.
            If Me.ScheduleWithThirdParty AndAlso Me.SelectedStationExportSettings IsNot Nothing Then
                If Me.SelectedStationExportSettings.SupportedFeatures.HasFlag(StationExportSupportedFeaturesFlags.CanUseFolderAsLogDestination) Then
                    Me.SelectedStationExportSettings.Description = EnumFunctions.EnumDescription(Me.SelectedStationExportSettings.ExportType)

                    ' The export writes one combined log file at StationExportFolder, and that
                    ' folder is created before the export is saved.
                    Me.SelectedStationExportSettings.LogFilesLocation.LocationType = LogFilesLocation.LocationTypeEnum.SingleCombinedLogFile
                    Me.SelectedStationExportSettings.LogFilesLocation.FirstFilePath = Me.StationExportFolder

                    SharedMethods.CreateDirectory(Me.StationExportFolder, False)
                End If
                Dim newStationExportResult As IntegerResult = Await Me._MyriadDatabase.WriteNewStationExportAsync(Me.SelectedStationExportSettings)
                If (newStationExportResult?.FailOrExceptionMessage() > "") Then
                    MessageBox.Show(newStationExportResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If
            End If

            ' _MyriadDatabase is not cleared after closing, so FinishSetupAsync calls
            ' CloseDatabase on it again.
            Me._MyriadDatabase.CloseDatabase()

            If Me.ScheduleWithThirdParty Then
                ' Opens the help page on importing third-party schedules.
                Helpers.ExecuteOpenHelpUrl("https://help.vendor.example/MSPost3rdImport")
            End If
        Else
            ' A fresh SharedSettings is loaded from the same profile, so only the data location
            ' and connection string change before it is saved.
            Dim newSharedSettings As New SharedSettings()
            newSharedSettings.LoadProfile(profileName, False, SharedSettings.LoadProfileReportingLevelFlags.None)
            With newSharedSettings.FileLocations
                .Data = Me.DataLocation
                .SqlConnectionSettings.ConnectionString = Me.SQLConnectionSettings.ConnectionString
                ' Validation runs on the new connection string before the profile is saved.
                .SqlConnectionSettings.ValidateConnectionString()
            End With


            ' A failed save only shows a warning, and the method still returns True.
            If Not newSharedSettings.SaveProfile() Then
                MessageBox.Show(My.Resources.SetupWizardResources.FileAndDatabaseLocationsCouldNotBeSavedErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
        End If

        'Actual successful return
        Return True
    End Function
    ''' <summary>
    ''' Writes the metrics choice only when _SetupComplete is set, but closes any open databases and
    ''' tracks metrics in every case.
    ''' </summary>
    Private Async Function FinishSetupAsync() As Task
        If Me._SetupComplete Then
            Dim settings As MetricsSettings = Metrics.Settings


            If Me.IsMetricsEnabled Then
                settings.IsEnabled = MetricsSettings.IsEnabledEnum.Yes
            Else
                settings.IsEnabled = MetricsSettings.IsEnabledEnum.No
            End If
            ' The setting is written under HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER, depending on
            ' where it lives, as the integer value of the enum.
            If settings.IsLocalMachineSetting Then
                BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\Metrics", "IsEnabled", CInt(settings.IsEnabled), -1L)
            Else
                BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_CURRENT_USER, "SOFTWARE\GaldeLio\Metrics", "IsEnabled", CInt(settings.IsEnabled), -1L)
            End If

            settings = Nothing
        End If

        ' The null-conditional call covers the case where the scheduling database was never
        ' opened.
        Me._MyriadDatabase?.CloseDatabase()

        'Close the new directory database
        If (Me._DirectoryDatabase IsNot Nothing) Then
            ' _DirectoryDatabase is assigned only when account creation runs and is set back to
            ' Nothing if creating the contact fails.
            Await (Me._DirectoryDatabase.CloseDatabaseAsync(True))
        End If

        ' Metrics are tracked last, after the enabled setting has been written.
        TrackMetrics()
    End Function

End Class
