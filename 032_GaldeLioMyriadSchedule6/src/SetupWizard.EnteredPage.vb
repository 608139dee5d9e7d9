' Handles what happens on entering each page of a setup wizard, and lets the user pick a database
' on a chosen SQL Server. OnEnteredPageAsync sets the Back, Next, Cancel and Finish buttons from
' the destination page, then runs that page's entry work. That work may read the license, choose a
' quick-setup database type from local SQL Server and LocalDB instances, or run database and
' station setup. After setup it moves CurrentPage to an outcome page and calls itself again, so
' that page's buttons and entry work apply too. BrowseForIxdeLinDatabaseAsync updates the shared
' fields _IxdeLinConnectionStr and _Progress.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.Data.SqlClient
Imports System.Windows

Partial Friend Class SetupWizard
    Inherits Window

    ''' <summary>
    ''' Returns True only when the connection dialog is accepted, a database is chosen and its
    ''' connection test passes; every other path returns False. _IxdeLinConnectionStr is overwritten
    ''' as soon as the dialog is accepted, even if a later step fails.
    ''' </summary>
    Private Async Function BrowseForIxdeLinDatabaseAsync() As Task(Of Boolean)

        Dim scSettings As New SqlConnectionSettings(_IxdeLinConnectionStr)
        If SqlConnectionSettingsWindow.Show(Me, scSettings) = False Then Return False
        _IxdeLinConnectionStr = scSettings.ConnectionString

        Dim dbName As String = ""

        Dim dbs As List(Of String) = Nothing

        Using New WaitCursor

            ' A new progress object is made for each browse and shared with the progress window,
            ' so enumeration can report into it.
            _Progress = New ProgressClass
            With _Progress
                .MultiLineCaption = DatabaseResources.ReadingDatabasesText
                .MultiLine = True
                .ShowSuccess = True
            End With

            Dim item As New ProgressItem(SetupWizardResources.TestingDatabaseConnectionText)
            _Progress.AddAction(item)

            Dim progWin As ProgressBarWindow = Nothing
            progWin = New ProgressBarWindow(_Progress)
            progWin.Owner = Me
            HelperWpf.CenterOverElement(progWin, Me)
            progWin.Show()

            Try

                ' Enumeration runs while the progress window is open. The window is closed on both
                ' the failure and the success path before any message box appears.
                dbs = IxdeLinDatabase.EnumerateDatabases(scSettings, _Progress)

            Catch ex As Exception

                progWin.Close()
                ReportError(String.Format(DatabaseResources.ReadingIxdeLinDatabasesOnSqlServerValueText, scSettings.ServerNameInstance), ex, False)
                Return False

            End Try

            progWin.Close()
            ' Zero databases ends the browse with an information message. Exactly one is taken
            ' without asking the user.
            If dbs.Count = 0 Then
                MessageBox.Show(DatabaseResources.NoIxdeLinDatabasesOnThisSqlServerText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                Return False
            End If
            If dbs.Count = 1 Then
                dbName = dbs.First
            Else

                ' Each name is both key and value, so the dialog shows the name and SelectedItem
                ' gives it back.
                Dim d As New Dictionary(Of String, Object)
                For Each s As String In dbs
                    d.Add(s, s)
                Next
                Dim parms As New SelectItemWindow.SelectItemParams With {.DialogTitle = "Select IxdeLin database", .DisplayKey = True}

                ' Closing the selection dialog without confirming abandons the browse with dbName
                ' unset.
                If New SelectItemWindow(d) With {.Owner = Me, .Parameters = parms}.ShowDialog = False Then
                    Return False
                End If

                dbName = parms.SelectedItem

            End If

            ' A failed test returns False, and the stored connection string keeps its old
            ' InitialCatalog.
            If Not Await scSettings.TestDatabaseConnectionAsync(dbName, 10, False) Then
                Return False
            End If

            'So that the user can see the database name in the Settings 
            Dim bldr As New SqlConnectionStringBuilder(_IxdeLinConnectionStr)
            bldr.InitialCatalog = dbName
            _IxdeLinConnectionStr = bldr.ConnectionString

        End Using

        Return True

    End Function

    Private Async Function OnEnteredPageAsync(args As WizardNavigationArgs) As Task

        ' For Completed or Finish_With_Export, Back, Next and Cancel are hidden and Finish is
        ' shown. For Software_Licensing_Info, Back is hidden while Next and Cancel stay visible.
        ' Any other page shows Back, Next and Cancel and hides Finish. Back's enabled state
        ' follows its visibility unless a page case below changes it.
        BackIsVisible = Not (args.DestinationPage = SetupWizardPageEnum.Software_Licensing_Info _
            OrElse args.DestinationPage = SetupWizardPageEnum.Finish_With_Export _
            OrElse args.DestinationPage = SetupWizardPageEnum.Completed)
        BackIsEnabled = BackIsVisible
        NextIsVisible = (Not (args.DestinationPage = SetupWizardPageEnum.Finish_With_Export _
                        OrElse args.DestinationPage = SetupWizardPageEnum.Completed))
        CancelIsVisible = (Not (args.DestinationPage = SetupWizardPageEnum.Finish_With_Export _
                        OrElse args.DestinationPage = SetupWizardPageEnum.Completed))
        FinishIsVisible = (args.DestinationPage = SetupWizardPageEnum.Finish_With_Export _
            OrElse args.DestinationPage = SetupWizardPageEnum.Completed)

        Select Case args.DestinationPage

            Case SetupWizardPageEnum.Software_Licensing_Info

                Await ReadLicenseAsync()

            Case SetupWizardPageEnum.Optional_Setup_Information

                ' Detection runs only while the quick-setup type still has the enum's default
                ' value, so a type set on an earlier visit is kept.
                If QuickSetupDatabaseType = Nothing Then

                    Dim instances As List(Of String) = DatabaseMethods.GetLocalSQLDBInstances(New Version(11, 0))

                    If instances IsNot Nothing Then

                        ' A name ending in MSSQLSERVER ends the search and uses the machine name.
                        ' A SQLEXPRESS match is recorded, but the loop goes on, so a later default
                        ' instance or other named instance replaces it. Any other name is taken at
                        ' once and ends the loop.
                        For Each name As String In instances

                            If name.EndsWith("MSSQLSERVER", StringComparison.InvariantCultureIgnoreCase) Then

                                'First prize is the default instance
                                QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.MSSQL
                                SQLConnectionSettings = New SqlConnectionSettings With {
                                    .ServerNameInstance = Environment.MachineName}

                                Exit For

                            ElseIf name.EndsWith("SQLEXPRESS", StringComparison.InvariantCultureIgnoreCase) Then
                                QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.MSSQL
                                SQLConnectionSettings = New SqlConnectionSettings With {
                                    .ServerNameInstance = name}
                            Else
                                QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.MSSQL
                                SQLConnectionSettings = New SqlConnectionSettings With {
                                    .ServerNameInstance = name}

                                Exit For
                            End If

                        Next

                    End If

                End If

                ' Once a full SQL Server instance has been chosen, the LocalDB checks are skipped.
                If QuickSetupDatabaseType <> Nothing Then Exit Select

                Dim dbVs As List(Of String) = DatabaseMethods.GetLocalDBVersions

                ' With no LocalDB versions, or with versions but no instances, the type becomes
                ' InstallLocalDB. When instances exist, MSSQLLocalDB is preferred over v11.0. If
                ' neither is present, the type keeps its default value.
                If dbVs IsNot Nothing AndAlso dbVs.Count > 0 Then

                    Dim instances As List(Of String) = DatabaseMethods.GetLocalDBInstances

                    If instances IsNot Nothing AndAlso instances.Count > 0 Then

                        If instances.Contains("MSSQLLocalDB", StringComparer.InvariantCultureIgnoreCase) Then
                            'First prize: LocalDb
                            QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.ExistingLocalDBInstance
                            SQLConnectionSettings = New SqlConnectionSettings With {
                                .ServerNameInstance = "(LocalDb)\MSSQLLocalDB"}
                        ElseIf instances.Contains("v11.0", StringComparer.InvariantCultureIgnoreCase) Then
                            QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.ExistingLocalDBInstance
                            SQLConnectionSettings = New SqlConnectionSettings With {
                                .ServerNameInstance = "(LocalDb)\v11.0"}
                        End If

                    Else

                        QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.InstallLocalDB

                    End If

                Else

                    QuickSetupDatabaseType = QuickSetupDatabaseTypeEnum.InstallLocalDB

                End If

            Case SetupWizardPageEnum.Credentials_Setup

                StationNameTextField.Focus()

                ' A license read failure is reported, and the wizard stays on this page.
                Try

                    Await ReadLicenseAsync()

                Catch ex As Exception

                    ReportError(SetupWizardResources.ReadingLicenseInformationErrorText, ex, False)

                End Try

            ' Back is disabled here when IsNewDatabase is True, overriding the value set above.
            Case SetupWizardPageEnum.Add_First_Station

                'I'm not sure why I did the following - it's probably important so I'll leave it code ilevel.
                BackIsEnabled = Not IsNewDatabase

                ' Station enabler data is read only when arriving forward, not when returning with
                ' Back.
                If args.IsForward Then

                    Await ReadStationEnablerAsync()

                End If

            Case SetupWizardPageEnum.Setup_User_Desktop_Database

                'Do everything for setting up the database.

                UpdateLayout()

                ' The page before setup is kept so that UpdatePageStatuses can mark the move from
                ' it to the outcome page.
                Dim prevPage As SetupWizardPage = CurrentPage

                Using New WaitCursor

                    ' IsBusy stays True for the whole setup run and is cleared before the page
                    ' statuses change.
                    IsBusy = True

                    ' Success leads to Add_First_Station for a new database, or to
                    ' Restart_Scheduler otherwise. Failure leads to QS_Setup_Error. FirstOrDefault
                    ' yields Nothing if that page is not in Pages.
                    If Await Me.RunDatabaseAndStationSetup() Then

                        If IsNewDatabase Then
                            CurrentPage = Me.Pages.Where(Function(p) p.PageType = SetupWizardPageEnum.Add_First_Station).FirstOrDefault
                        Else
                            CurrentPage = Me.Pages.Where(Function(p) p.PageType = SetupWizardPageEnum.Restart_Scheduler).FirstOrDefault
                        End If
                    Else
                        CurrentPage = Me.Pages.Where(Function(p) p.PageType = SetupWizardPageEnum.QS_Setup_Error).FirstOrDefault
                    End If
                    IsBusy = False

                End Using

                UpdatePageStatuses(prevPage, CurrentPage, args.IsForward = True)
                ' Re-entering with IsForward True applies the button rules for the outcome page
                ' and runs its own case. Reaching Add_First_Station this way therefore also reads
                ' the station enabler.
                Await OnEnteredPageAsync(New WizardNavigationArgs With {.IsForward = True, .DestinationPage = CurrentPage.PageType})

            Case SetupWizardPageEnum.Finish_With_Export

                ' Both final pages mark setup as complete.
                _SetupComplete = True

            Case SetupWizardPageEnum.Completed

                _SetupComplete = True

        End Select

    End Function

End Class
