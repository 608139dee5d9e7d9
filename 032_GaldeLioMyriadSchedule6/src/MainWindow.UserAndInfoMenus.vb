' Ties the main window to the logged-in user and supplies the Reports and Help menu handlers.
' Login goes through ProcessUserLogin, which sets CurrentUser (whose setter refreshes pane
' visibility and command states), builds the view model for the first player, hands off to
' LayoutManager and uses the Media table to decide whether the demo pack bar appears. Logout has
' two steps: ProcessUserLoggingOut runs while CurrentUser is still set, and ProcessUserLoggedOut
' then clears the user and the player view model. Several read-only properties forward
' application-wide objects. The Help handlers write a support-warning suppression time to both
' PlayoutSettingsCore and the license manager.
Imports System.ComponentModel
Imports System.Windows
Imports Prism.Commands
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.InteractionRequests
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.PlaybackLogic
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadSchedule6.UI

Partial Friend Class MainWindow
    Inherits Window
    Implements INotifyPropertyChanged, GongSolutions.Wpf.DragDrop.IDropTarget, IMainWindow


    ''' <summary>
    ''' Changing the user changes which panes and commands apply, so the setter pushes every
    ''' dependent notification and CanExecute refresh itself, and callers do not have to.
    ''' </summary>
    Public Property CurrentUser As MyriadUser Implements IMainWindow.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Private Set(ByVal value As MyriadUser)
            ' When the stored user is Nothing, the assignment always goes ahead, so setting
            ' Nothing while it is already Nothing still raises every notification below.
            If _CurrentUser Is Nothing OrElse Not CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))

                NotifyPropertyChanged(NameOf(IsFastStationSwitcherVisible))
                NotifyPropertyChanged(NameOf(IsResearchPaneVisible))

                ' Runs after the visibility notifications so the actual pane state is recomputed
                ' from the new user.
                UpdateResearchPaneActualVisibility()

                ' These commands depend on the user. Without these calls their bound menu items
                ' would keep the enabled state they had for the previous user.
                ManageMyAccountCommand.RaiseCanExecuteChanged()
                DisplayLicensingCommand.RaiseCanExecuteChanged()
                OpenImportWizardCommand.RaiseCanExecuteChanged()
                ReplicateCommand.RaiseCanExecuteChanged()
                BrowseRemoteMediaCommand.RaiseCanExecuteChanged()
                DisplayMediaFutureMovesCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property


    Public ReadOnly Property DisplayPreferencesCommand As DelegateCommand
        Get
            Return _DisplayPreferencesCommand
        End Get
    End Property


    ''' <summary>
    ''' The dialog is modal and owned by this window, so it stays in front of the main window and
    ''' blocks it until closed.
    ''' </summary>
    Private Sub DisplayPreferences()
        Dim Win As New CurrentUserPreferencesWindow(My.Application.MyriadDatabase, CurrentUser, False)
        Win.Owner = Me
        Win.ShowDialog()
    End Sub


    Public ReadOnly Property ManageMyAccountCommand As DelegateCommand
        Get
            Return _ManageMyAccountCommand
        End Get
    End Property

    ''' <summary>
    ''' Disabled with no user logged in and for system accounts. Every other user may manage their
    ''' own account.
    ''' </summary>
    Private Function CanManageMyAccount() As Boolean
        If _CurrentUser Is Nothing Then Return False
        If CurrentUser.IsSystemAccount Then Return False
        Return True
    End Function

    Public Property FirstMediaPlayerViewModel() As MediaPlayerViewModel
        Get
            Return _FirstMediaPlayerViewModel
        End Get
        Set(ByVal value As MediaPlayerViewModel)
            ' As with CurrentUser, a stored value of Nothing always leads to an assignment and a
            ' notification.
            If _FirstMediaPlayerViewModel Is Nothing OrElse Not _FirstMediaPlayerViewModel.Equals(value) Then
                _FirstMediaPlayerViewModel = value

                ' Any exception from handing the view model to SinglePlayer is swallowed, so the
                ' field and the property notification are still updated.
                Try
                    SinglePlayer.MediaPlayerViewModel = value
                Catch ex As Exception
                End Try

                NotifyPropertyChanged(NameOf(FirstMediaPlayerViewModel))
            End If
        End Set
    End Property

    Private Sub ProcessUserLogin(ByVal newUser As MyriadUser) Implements IMainWindowBasic.ProcessUserLogin
        ' Set first because the steps below read CurrentUser, its preferences and the commands its
        ' setter refreshes.
        CurrentUser = newUser

        If CurrentUser IsNot Nothing Then
            'Just access the property to force it to create the object ready for later
            Dim MyDummy = CurrentUser.Preferences.Layout

            ' Only a real login maximises the window. A Nothing user leaves the window state
            ' alone.
            WindowState = System.Windows.WindowState.Maximized
        End If

        ' Always wraps the player at index 1 of the media engine, whether or not a user was given.
        FirstMediaPlayerViewModel = New MediaPlayerViewModel(MediaEngine.MediaPlayers.Players(1), MyriadDatabase)

        LayoutManager.ProcessUserLogin(newUser)
        ' The title is updated asynchronously. Nothing here waits for it.
        DesktopAppShared.UpdateWindowTitleAsync(Me)

        ' The bar is never shown when the setting forbids it or there is no database. Otherwise it
        ' depends on the lowest MediaId in the Media table.
        If My.Settings.NeverShowDownloadBar OrElse My.Application.MyriadDatabase Is Nothing Then
            IsDemoPackBarVisible = False
        Else
            Try
                ' If opening the connection fails, the outer catch swallows the error and
                ' IsDemoPackBarVisible keeps whatever value it had before.
                Using DatabaseConnection = My.Application.MyriadDatabase.GetNewDbConnection(False)
                    Try
                        Using cmd = New SqlCommand("SELECT Top 1 ([MediaId]) FROM [Media] ORDER BY [MediaId]", DatabaseConnection)
                            ' ExecuteScalar returns Nothing when the table has no rows. A table
                            ' with MediaIds 0 and 5 returns 0, which also shows the bar. A table
                            ' whose lowest id is 3 hides it.
                            Dim o = cmd.ExecuteScalar
                            If o Is Nothing Then
                                'The database is empty so show the demo pack bar
                                IsDemoPackBarVisible = True
                            ElseIf o = 0 Then
                                IsDemoPackBarVisible = True
                            Else
                                IsDemoPackBarVisible = False
                            End If
                        End Using
                    Catch ex2 As Exception
                        ' A failing query hides the bar instead of showing it on a guess.
                        IsDemoPackBarVisible = False
                    End Try
                End Using
            Catch ex As Exception
            End Try
        End If

        ' Notifies again only when the pane is both wanted and available, so that bindings pick up
        ' state that may have become known during the login steps above.
        If IsResearchPaneVisible AndAlso IsResearchPaneAvailable Then
            NotifyPropertyChanged(NameOf(IsResearchPaneAvailable))
            NotifyPropertyChanged(NameOf(IsResearchPaneVisible))

            UpdateResearchPaneActualVisibility()
        End If

        ' A catch-all refresh for every DelegateCommand on the window, covering commands that the
        ' CurrentUser setter does not refresh.
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)

        NotifyPropertyChanged(NameOf(ActiveStation))
    End Sub

    Public Sub ProcessUserLoggingOut(ByVal loggingOutUser As MyriadUser) Implements IMainWindowBasic.ProcessUserLoggingOut

        ' The width is saved only while the pane is shown, expanded and laid out. A hidden column
        ' reports an ActualWidth of 0 and a collapsed pane its strip's width, either of which
        ' would overwrite the saved width. This must run before ProcessUserLoggedOut clears
        ' CurrentUser.
        If IsResearchPaneActuallyVisible Then
            SaveResearchPaneWidth()
        End If

        ' Runs while the user is still current, so LayoutManager can still act on that user's
        ' layout.
        LayoutManager.ProcessUserLoggingOut(loggingOutUser)

        IsDemoPackBarVisible = False
    End Sub

    Public Sub ProcessUserLoggedOut() Implements IMainWindowBasic.ProcessUserLoggedOut
        ' Runs before CurrentUser is cleared. Clearing the user then disables the user-dependent
        ' commands through the setter.
        LayoutManager.ProcessUserLoggedOut()
        CurrentUser = Nothing
        FirstMediaPlayerViewModel = Nothing
        DesktopAppShared.UpdateWindowTitleAsync(Me)
    End Sub

#Region "Menu: Reports: Database"

    ''' <summary>
    ''' Each report handler catches failures and shows a localised error text instead of letting the
    ''' exception escape from the click.
    ''' </summary>
    Private Sub SystemDatabaseStatsMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SystemDatabaseStatsMenuItem.Click
        Try
            GaldeLio.MyriadDatabaseCore6.UI.Reports.Database.RunDatabaseFileStatsReport(Me, MyriadDatabase, False)
        Catch ex As Exception
            ReportError(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DisplayingDatabaseStatisticsReportErrorText, ex)
        End Try
    End Sub

    Private Sub SystemDatabaseFilesInfoMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SystemDatabaseFilesInfoMenuItem.Click
        Try
            GaldeLio.MyriadDatabaseCore6.UI.Reports.Database.RunDatabaseFilesInformationReport(Me, SharedSettings.FileLocations.SqlConnectionSettings, False)
        Catch ex As Exception
            ReportError(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DisplayingDatabaseFileInformationReportErrorText, ex, False)
        End Try
    End Sub


    Private Sub SoftwareLocationInfoMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SoftwareLocationInfoMenuItem.Click
        Try
            GaldeLio.MyriadDatabaseCore6.UI.Reports.Database.RunSoftwareVersionSummaryReport(Me, MyriadDatabase, False)
        Catch ex As Exception
            ReportError(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DisplayingSoftwareLocationReportErrorText, ex)
        End Try
    End Sub

#End Region


#Region "Menu: Reports: Misc"
    Private Sub StationInformationReportMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles StationInformationReportMenuItem.Click
        Try
            GaldeLio.MyriadDatabaseCore6.UI.Reports.Station.RunStationInformationReport(Me, MyriadDatabase, False)
        Catch ex As Exception
            ReportError(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DisplayingDatabaseStationInformationReportErrorText, ex)
        End Try
    End Sub

    ''' <summary>
    ''' No try/catch here, so any exception thrown by this report call propagates out of the click
    ''' handler.
    ''' </summary>
    Private Sub UserSummaryMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles UserSummaryMenuItem.Click
        ReportManagement.RunUserSummaryReport(Me)
    End Sub
#End Region


    Public ReadOnly Property MediaEngine As MediaEngine
        Get
            Return My.Application.MediaEngine
        End Get
    End Property

    Public ReadOnly Property MediaPlayers As MediaPlayers
        Get
            ' Returns Nothing when the application has no media engine, where reading
            ' MediaEngine.MediaPlayers directly would throw.
            Return If(My.Application.MediaEngine Is Nothing, Nothing, My.Application.MediaEngine.MediaPlayers)
        End Get
    End Property

    Public ReadOnly Property AllowedFeatures As Application.AllowedFeaturesClass
        Get
            Return My.Application.AllowedFeatures
        End Get
    End Property

    Public ReadOnly Property PlayoutSettings As ScheduleSettings
        Get
            Return My.Application.ScheduleSettings
        End Get
    End Property

    Public ReadOnly Property SharedSettings As SharedSettings
        Get
            Return My.Application.SharedSettings
        End Get
    End Property

#Disable Warning IDE1006 ' Naming Styles
    Public ReadOnly Property LicenseManager As Licensing6.LicenseManager
#Enable Warning IDE1006 ' Naming Styles
        Get
            ' The null-conditional returns Nothing if My.Application is Nothing, which is why
            ' every Help handler tests for Nothing before use.
            Return My.Application?.LicenseManager
        End Get
    End Property


#Region "Menu: Help"
    Private Sub DismissSupportWarning2DaysMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DismissSupportWarning2DaysMenuItem.Click
        ' No is the default button, and any answer other than No goes ahead.
        If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DismissSupportExpiryNotificationForValueDaysText, 2), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            If LicenseManager IsNot Nothing Then
                Dim tmp1 As DateTime = DateTime.UtcNow
                ' The time is cut to midnight UTC before adding 48 hours. Dismissing at 23:30 UTC
                ' therefore ends the suppression at midnight two days later, 24.5 hours away.
                tmp1 = tmp1.Date
                PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc = tmp1.AddHours(48)
                ' The same instant is stored in the settings and passed to the license manager, so
                ' both hold the same expiry time.
                LicenseManager.SuppressSupportExpiredWarningUntilUtc = PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc
            End If
        End If
    End Sub

    Private Sub DismissSupportWarning7DaysMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DismissSupportWarning7DaysMenuItem.Click
        If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DismissSupportExpiryNotificationForValueDaysText, 7), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            If LicenseManager IsNot Nothing Then
                Dim tmp7 As DateTime = DateTime.UtcNow
                ' Midnight UTC today plus seven days. The suppression lasts between six and seven
                ' full days, depending on the time of dismissal.
                tmp7 = tmp7.Date
                PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc = tmp7.AddDays(7)
                LicenseManager.SuppressSupportExpiredWarningUntilUtc = PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc
            End If
        End If
    End Sub

    Private Sub DismissSupportWarning14DaysMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DismissSupportWarning14DaysMenuItem.Click
        If MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DismissSupportExpiryNotificationForValueDaysText, 14), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            If LicenseManager IsNot Nothing Then
                Dim tmp14 As DateTime = DateTime.UtcNow
                ' Midnight UTC today plus fourteen days, as in the shorter options.
                tmp14 = tmp14.Date
                PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc = tmp14.AddDays(14)
                LicenseManager.SuppressSupportExpiredWarningUntilUtc = PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc
            End If
        End If
    End Sub

    Private Sub DismissSupportWarningMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles DismissSupportWarningMenuItem.Click
        If LicenseManager IsNot Nothing Then
            Dim Info1 As String = MyriadPlayoutCore6.My.Resources.PlayoutStringResources.SupportContractExpiredInfo1Text
            Dim Info2 As String = MyriadPlayoutCore6.My.Resources.PlayoutStringResources.SupportContractExpiredInfo2Text
            Dim Info3 As String = MyriadPlayoutCore6.My.Resources.PlayoutStringResources.SupportContractExpiredInfo3Text

            Dim tmp1 As DateTime
            ' The format puts a blank line between each of the three texts. Closing the dialog
            ' returns Cancel, which leaves without changes.
            Select Case MessageBox.Show(String.Format("{1}{0}{0}{2}{0}{0}{3}", Environment.NewLine, Info1, Info2, Info3), GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                Case MessageBoxResult.Cancel
                    Exit Sub
                Case MessageBoxResult.Yes
                    Try
                        ' Opens the support contact page. A failure to launch it is ignored, and
                        ' nothing is suppressed on this path.
                        System.Diagnostics.Process.Start("https://support.example/contact")
                    Catch ex As Exception
                    End Try
                    Exit Sub
                Case MessageBoxResult.No
                    ' The second prompt defaults to No. Only an explicit Yes here reaches the
                    ' suppression below.
                    If MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DismissSupportExpiryNotificationIndefinitelyText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        Exit Sub
                    End If
            End Select

            tmp1 = DateTime.UtcNow
            tmp1 = tmp1.Date
            ' Fifty years past midnight UTC today, which in practice suppresses the warning
            ' permanently.
            PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc = tmp1.AddYears(50)
            LicenseManager.SuppressSupportExpiredWarningUntilUtc = PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc
        End If
    End Sub

#End Region


End Class
