' Runs the wizard's database-and-station setup stage as a single async function that returns False
' on failure and True when it reaches the end. It first builds a list of progress items: database,
' security (only when that feature is allowed), shared settings and station. It then works through
' them in that order. It creates or confirms the station SQL database, opens the directory
' database when security is allowed, and saves the data location and connection string to the
' shared-settings profile. For a database it has just created, it also writes the station details
' and logo. IsNewDatabase is set on every exit from the main block.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Windows
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Publishing6
Imports GaldeLio.Licensing6
Imports GaldeLio.Localisation
Imports SharedMethods = GaldeLio.Common6.SharedMethods
Imports UniversalControls = GaldeLio.Common6.UI.UniversalControls

Partial Class SetupWizard
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Functions"

    Private Async Function RunDatabaseAndStationSetup() As Task(Of Boolean)
        ' Set only by the creation branch. The Finally block copies it to IsNewDatabase, and it
        ' decides whether the station details are written later on.
        Dim newDatabase As Boolean

        EnterMethod2(DebugMode.Error, "")

        ' Timed across the whole stage, but the elapsed time is stored only when the method
        ' reaches its successful end.
        Dim setupTimer As Stopwatch = Stopwatch.StartNew

        'Get the profile being used by Playout or running Setup.
        Dim profileName As String = Application.ProfileName

        Try
            Dim databaseResult As Boolean

            'Database optimisation and fixing is optional, and doesn't require a licence.

            Dim setupProgress As New ProgressClass

            ' The progress items are shown in the order they are added, which matches the order of
            ' the steps below.
            setupProgress.MultiLineCaption = MyriadDatabaseCore6.My.Resources.SetupWizardResources.SettingUpMyriadColonText
            setupProgress.MultiLine = True
            setupProgress.ShowSuccess = True

            Dim databaseProgress As New ProgressItem(MyriadDatabaseCore6.My.Resources.SetupWizardResources.SettingUpDatabaseText)
            setupProgress.AddAction(databaseProgress)

            ' Always created so the security block can update it, but added to the visible list
            ' only when Security is allowed.
            Dim securityProgress As New ProgressItem(MyriadDatabaseCore6.My.Resources.SetupWizardResources.SettingUpSecurityText)
            If Me.AllowedFeatures.Security Then
                setupProgress.AddAction(securityProgress)
            End If

            Dim saveSharedSettingsProgress As New ProgressItem(MyriadDatabaseCore6.My.Resources.SetupWizardResources.SavingFileDatabaseSettingsText)
            setupProgress.AddAction(saveSharedSettingsProgress)

            Dim stationProgress As New ProgressItem(MyriadDatabaseCore6.My.Resources.SetupWizardResources.ConfiguringStationText)
            setupProgress.AddAction(stationProgress)

            ' Publishes the progress list before any work starts, so each step's Progress and
            ' Success changes appear as they happen.
            Me.SetupProgressActions = setupProgress

            'If we already have a database selected (as in Retail versions, or during OptionalSteps) then we don't need to create a new database.

            If (Me.SelectedDatabase Is Nothing) AndAlso (Me.StationDatabaseName > "") Then

                'We have to create a database, either due to a brand new setup, or a change of database.

                Dim dbName As String = SanitiseFilename(Me.StationDatabaseName).Replace(" ", "").Trim

                ' Spaces are removed after sanitising, so "My Station" reaches these checks as
                ' "MyStation" if sanitising leaves it unchanged. A name that ends up empty or
                ' whitespace-only is rejected before any SQL call.
                If String.IsNullOrWhiteSpace(dbName) Then
                    'The name we end up with must still validate - and can be zero length.
                    MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.MustEnterSomeValidLettersForYourStationNameText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    ExitMethod2(DebugMode.Error, "no database")
                    Return False
                End If

                ' The check is case-insensitive, so "directorysql" or "DIRECTORYSQL" is refused as
                ' well.
                If dbName.Equals("DirectorySQL", StringComparison.InvariantCultureIgnoreCase) Then
                    MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CannotUseNameValueAsItIsReservedText, Me.StationDatabaseName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    ExitMethod2(DebugMode.Error, "reserved name database")
                    Return False
                End If

                ' A non-Nothing connection is treated as an existing database, which needs no
                ' creation. Nothing leads to the creation branch below.
                Using sqlconnection As SqlConnection = Await Me.SQLConnectionSettings.GetDatabaseConnectionAsync(dbName, True)

                    If sqlconnection IsNot Nothing Then
                        databaseProgress.Progress = 100
                        databaseProgress.Success = ProgressItem.SuccessEnum.Yes
                    Else
                        databaseProgress.Caption = MyriadDatabaseCore6.My.Resources.SetupWizardResources.CreatingStationDatabaseText
                        databaseProgress.Progress = 20

                        'Fake some progress

                        Dim cts As New CancellationTokenSource
                        ' Not awaited. It advances the item toward 80 while the real work runs,
                        ' and it stops when the token is cancelled in the Finally block.
                        MediaEngineCoreMethods.DoFakeProgressAsync(databaseProgress, 80, cts.Token)

                        Try
                            ' Creation runs on a thread-pool task. newDatabase is written inside
                            ' the lambda and read after the Await, so the value is in place by the
                            ' time it is used.
                            databaseResult = Await Task.Run(Async Function()
                                                                newDatabase = Await CreateNewDatabase(dbName, databaseProgress)
                                                                Return newDatabase
                                                            End Function)

                            If Not databaseResult Then
                                ExitMethod2(DebugMode.Error, "failed to create Database")
                            End If

                            databaseProgress.Progress = 100
                            databaseProgress.Success = ProgressItem.SuccessEnum.Yes
                        Catch ex As Exception
                            databaseProgress.Success = ProgressItem.SuccessEnum.No
                            ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CreatingTheNewDatabaseErrorText, ex, False)
                            ExitMethod2(DebugMode.Error, "failed to create Database")
                            Return False
                        Finally
                            cts.Cancel()
                        End Try
                    End If
                End Using
            End If

            ' Checked whether or not the creation branch ran, so a wizard with no database
            ' selected stops here with a warning.
            If Me.SelectedDatabase Is Nothing Then
                'OptionalSteps and Setup had an existing database - but the user reset to the settings file.
                databaseProgress.Success = ProgressItem.SuccessEnum.No
                MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.YouHaveNotSelectedADatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                ExitMethod2(DebugMode.Error, "no database")
                Return False
            Else
                databaseProgress.Progress = 100
                databaseProgress.Success = ProgressItem.SuccessEnum.Yes
            End If

            If Me.AllowedFeatures.Security Then
                Dim cts As New CancellationTokenSource
                ' This product description is given to the directory database used for the
                ' security setup.
                Dim Product As New ProductInfo("SetupWizard", "SETUP", "Myriad Schedule v6", 10105)
                Me._DirectoryDatabase = New DirectoryDatabase(Product)

                With Me._DirectoryDatabase
                    ' The directory database takes its profile from the same profile as the rest
                    ' of setup, but uses the connection string chosen in the wizard.
                    .LoadProfile(profileName, True)
                    .SqlConnectionSettings = New SqlConnectionSettings(Me.SQLConnectionSettings.ConnectionString)

                    securityProgress.Progress = 10

                    'Fake some progress

                    MediaEngineCoreMethods.DoFakeProgressAsync(securityProgress, 90, cts.Token)

                    Try
                        ' OpenDatabaseAsync refers to _DirectoryDatabase through the enclosing
                        ' With. AutoCreateEnum.Always is passed so that the directory database can
                        ' be created if it is missing. Both a False result and an exception end
                        ' the stage with False.
                        If Not Await Task.Run(Function() .OpenDatabaseAsync(.DatabaseName, DirectoryDatabase.AutoCreateEnum.Always, True)) Then
                            securityProgress.Success = ProgressItem.SuccessEnum.No
                            ExitMethod2(DebugMode.Error, "directory failure")
                            Return False
                        End If
                    Catch ex As Exception
                        securityProgress.Success = ProgressItem.SuccessEnum.No
                        ExitMethod2(DebugMode.Error, "directory failure")
                        Return False
                    Finally
                        cts.Cancel()
                    End Try

                    securityProgress.Success = ProgressItem.SuccessEnum.Yes
                    securityProgress.Progress = 100
                End With
            End If

            Dim SharedSettings As New SharedSettings

            With SharedSettings

                ' The shared-settings profile is loaded first, so that only the data location and
                ' connection string are changed before it is saved back.
                .LoadProfile(profileName, False, SharedSettings.LoadProfileReportingLevelFlags.None)

                With .FileLocations
                    .Data = Me.DataLocation
                    saveSharedSettingsProgress.Progress = 25
                    .SqlConnectionSettings.ConnectionString = Me.SQLConnectionSettings.ConnectionString
                    ' The connection string is validated after it is assigned, before SaveProfile
                    ' writes it to the profile.
                    .SqlConnectionSettings.ValidateConnectionString()
                    saveSharedSettingsProgress.Progress = 50
                End With

                If Not .SaveProfile Then
                    saveSharedSettingsProgress.Success = ProgressItem.SuccessEnum.No
                    MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.FileAndDatabaseLocationsCouldNotBeSavedErrorText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    ExitMethod2(DebugMode.Error, "failed to save Shared Settings")
                    Return False
                End If

                ' Only the Failed and NotFound results stop the stage. Any other result carries
                ' on.
                Select Case .ValidateSettings(SharedSettings.LoadProfileReportingLevelFlags.None, True)
                    Case SharedSettings.LoadSettingsResultEnum.Failed, SharedSettings.LoadSettingsResultEnum.NotFound
                        ExitMethod2(DebugMode.Error, "failed to save Validate Settings")
                        Return False
                End Select

                saveSharedSettingsProgress.Progress = 100
                saveSharedSettingsProgress.Success = ProgressItem.SuccessEnum.Yes

            End With

            ' Built from the freshly saved file locations, so it uses the same connection string
            ' that was just stored.
            Me._MyriadDatabase = New MyriadDatabase(Nothing, SharedSettings.FileLocations, Nothing)

            ' Station details are written only for a database created in this run. An existing
            ' database keeps its own station information.
            If newDatabase Then

                'Let's do some fake progress - we open the database, but the whole thing hasn't been done for us.
                Dim cts As New CancellationTokenSource
                MediaEngineCoreMethods.DoFakeProgressAsync(stationProgress, 80, cts.Token)

                With _MyriadDatabase
                    ' Schedule default creation is bypassed in this open call.
                    Dim openResult = Await .OpenDatabaseAsync(SelectedDatabase.DBName, Me.SQLConnectionSettings.ConnectionString, New OpenDatabaseParams(True, False) With {.BypassScheduleDefaultCreation = True})

                    If openResult Then
                        ' Station index 0 is read, updated with the wizard's name, call sign,
                        ' tagline and API key, and then written back.
                        Dim si As StationInfo = Await .ReadStationInfoAsync(0, False)

                        If si IsNot Nothing Then
                            With si
                                .StationName = StationDatabaseName
                                .CallSign = StationCallSign
                                .Tagline = StationTagLine
                                .BRApiKey = BRAPIKey
                            End With
                            .WriteStationInfo(si)

                            'This code is duplicated in AutoSetup.

                            If Not String.IsNullOrWhiteSpace(StationLogoUri) Then
                                ' The logo path is derived for station 0, and its folder is
                                ' created first so the download has somewhere to write.
                                Dim logoFilename = _MyriadDatabase.GetStationLogoFilename(0)

                                SharedMethods.CreateDirectory(System.IO.Path.GetDirectoryName(logoFilename))

                                Try
                                    ' A failed logo download is reported without blocking, so
                                    ' setup still completes.
                                    DownloadBDotRLogo(logoFilename)
                                Catch ex As Exception
                                    ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.DownloadingStationLogoFromBroadcastDotRadioErrorText, ex, False)
                                End Try
                            End If
                        End If
                    End If
                End With

            End If

            ' Reached both with and without the station-details work, so the station item always
            ' ends as a success here.
            stationProgress.Progress = 100
            stationProgress.Success = ProgressItem.SuccessEnum.Yes

            'OK, we've done our job - so let's let the user play with the UI if they want.

            Await Task.Delay(750)

        Catch ex As Exception
            ' Any exception not handled by an inner block is reported here and turns the whole
            ' stage into a False result.
            ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.SettingUpMyriadText, ex, False)
            ExitMethod2(DebugMode.Error, "failed with unhandled exception")
            Return False
        Finally
            ' Runs on every return from the Try block, including the failure paths, so
            ' IsNewDatabase reflects whether a database was created even when a later step fails.
            Me.IsNewDatabase = newDatabase
        End Try

        ' Skipped on every early return, so _SetupDuration is set only after a successful run.
        setupTimer.Stop()
        Me._SetupDuration = setupTimer.Elapsed

        Return True
    End Function


#End Region

End Class
