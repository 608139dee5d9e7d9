' Runs the setup wizard's database checks, page navigation and close handling.
' DoDatabaseChecksAsync opens a progress window and tests the SQL Server connection through
' TestDBConnectionWithProgressAsync. It then reads the Myriad database descriptions and fills
' AvailableDatabases, SelectedDatabase and IsNewDatabase. Next and Back let OnLeavingPageAsync
' veto the move or choose the destination, then switch CurrentPage and call OnEnteredPageAsync.
' Closing is refused while IsBusy is set; otherwise the user confirms unless setup is complete,
' and FinishSetupAsync runs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls

Partial Class SetupWizard
    Inherits Window

#Region "Routines"
    ''' <summary>
    ''' Returns True only when the connection test passed and the description read raised no
    ''' exception. Failures return False, and the inner Finally closes the progress window on every
    ''' path.
    ''' </summary>
    Public Async Function DoDatabaseChecksAsync() As Task(Of Boolean)
        Try
            ' Where we read items from the databases such as inline overlay regions and the visualisers, show progress, so check the databases

            Const WAIT_DURATION = 1.0

            _Progress = New Common6.ProgressClass
            With _Progress
                .MultiLineCaption = SetupWizardResources.DatabaseChecksText
                .MultiLine = True
                .ShowSuccess = True
            End With

            Dim ConnectionOpenProgress = New ProgressItem(SetupWizardResources.TestingDatabaseConnectionText)
            _Progress.AddAction(ConnectionOpenProgress)

            Dim TestDatabasesProgress = New ProgressItem(SetupWizardResources.ReadingMyriadDatabasesText)
            _Progress.AddAction(TestDatabasesProgress)
            ' The delay starts before the work and is awaited after it, so the window stays up for
            ' at least one second. If the checks take 0.3 s, the window still shows for 1 s; if
            ' they take 3 s, no extra wait is added.
            Dim EndOfAnimation = Task.Delay(WAIT_DURATION * 1000)

            Dim ProgressWindow As ProgressBarWindow = Nothing
            Try

                ProgressWindow = New ProgressBarWindow(_Progress) With {.Owner = Me}
                HelperWpf.CenterOverElement(ProgressWindow, Me)

                ProgressWindow.Show()

                ' read all databases
                Dim TestSQLServerOK = Await TestDBConnectionWithProgressAsync(ConnectionOpenProgress, 10, False)
                ConnectionOpenProgress.Progress = 100
                ConnectionOpenProgress.Success = IIf(TestSQLServerOK, ProgressItem.SuccessEnum.Success, ProgressItem.SuccessEnum.Fail)
                ' The early return still runs Finally, which closes the progress window.
                If TestSQLServerOK = False Then Return False
                Dim AvailableDatabases = Await Databases.ReadAllDatabaseDescriptionsAsync(SQLConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.Myriad, CancellationToken.None)
                TestDatabasesProgress.Success = ProgressItem.SuccessEnum.Success
                TestDatabasesProgress.Progress = 100

                ' No Myriad databases, or a Nothing result, switches the wizard into creating a
                ' new database with nothing selected.
                If AvailableDatabases Is Nothing OrElse AvailableDatabases.Count = 0 Then
                    Me.AvailableDatabases = New ObservableCollection(Of DatabaseDescription)
                    Me.SelectedDatabase = Nothing
                    ' make new database
                    IsNewDatabase = True
                Else ' Myriad databases have been identified
                    Me.AvailableDatabases = New ObservableCollection(Of DatabaseDescription)(AvailableDatabases)
                    ' Preselects the most recently accessed database. For equal timestamps the
                    ' ordering is stable, so the earlier entry in the read list wins.
                    Me.SelectedDatabase = AvailableDatabases.OrderByDescending(Function(d) d.LastAccessedDateTime).FirstOrDefault

                    IsNewDatabase = False
                End If

                Await EndOfAnimation

            Catch ex As Exception
                ReportError(SetupWizardResources.CarryingOutChecksOnTheDatabaseConfigurationErrorText, ex, False)
                Return False
            Finally
                ' Clears the shared _Progress so later calls start from a fresh ProgressClass.
                _Progress = Nothing
                If Not ProgressWindow Is Nothing Then ProgressWindow.Close()
                ProgressWindow = Nothing
            End Try
        Catch ex As Exception
            ' Failures outside the inner block are returned as False without being reported.
            Return False
        End Try
        Return True
    End Function

#End Region

#Region "Control Events"
    Private Async Sub NextButton_Click(sender As Object, e As RoutedEventArgs)
        'Check current page, if valid, move to next page

        Dim NavigationArgs = New WizardNavigationArgs With {.IsForward = True}
        Dim PreviousPage = CurrentPage
        ' OnLeavingPageAsync can set Cancel to stay on the page, and it sets DestinationPage,
        ' which may skip pages.
        Await OnLeavingPageAsync(NavigationArgs)
        If NavigationArgs.Cancel = True Then Return

        ' The target is the page the leaving step routed to. The direction only reaches
        ' UpdatePageStatuses and OnEnteredPageAsync.
        CurrentPage = Pages.Where(Function(p) p.PageType = NavigationArgs.DestinationPage).FirstOrDefault
        ' Receives both the page left and the page entered, so statuses for both can be updated.
        UpdatePageStatuses(PreviousPage, CurrentPage, NavigationArgs.IsForward)

        Await OnEnteredPageAsync(NavigationArgs)
    End Sub

    Private Async Sub BackButton_Click(sender As Object, e As RoutedEventArgs)
        'Check current page, if valid, move to previous page

        Dim NavigationArgs = New WizardNavigationArgs
        Dim PreviousPage = CurrentPage
        Await OnLeavingPageAsync(NavigationArgs)
        If NavigationArgs.Cancel = True Then Return

        CurrentPage = Pages.Where(Function(p) p.PageType = NavigationArgs.DestinationPage).FirstOrDefault
        UpdatePageStatuses(PreviousPage, CurrentPage, NavigationArgs.IsForward)
        Await OnEnteredPageAsync(NavigationArgs)
    End Sub

    ''' <summary>
    ''' Because this is an Async Sub, e.Cancel is decided before the first Await. Anything set after
    ''' an Await would come too late to stop the window closing.
    ''' </summary>
    Private Async Sub SetupWizard_Closing(sender As Object, e As CancelEventArgs)
        If Me.IsBusy Then
            e.Cancel = True
            Return
        End If

        If _SetupComplete = False Then
            If MessageBox.Show(SetupWizardResources.AreYouSureYouWantToCancelSetupQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                e.Cancel = True
            End If
        End If
        If e.Cancel Then Return

        ' While FinishSetupAsync runs, IsBusy makes any further close attempt cancel at the first
        ' check.
        Me.IsBusy = True
        Using WaitCursor = New WaitCursor
            Await FinishSetupAsync()
        End Using
        Me.IsBusy = False

    End Sub

    Private Async Sub TestSqlServerConnection()
        Me.IsBusy = True
        ' Runs the installation test on a thread pool thread so the UI stays responsive while
        ' IsBusy is set.
        Await Task.Run(AddressOf TestSqlServerInstallation)
        Me.IsBusy = False
    End Sub

    ''' <summary>
    ''' Two tasks run side by side. One animates progress up to the deadline; the other runs the
    ''' real test. The animation never cancels the test; the test result alone decides the return
    ''' value.
    ''' </summary>
    Private Async Function TestDBConnectionWithProgressAsync(progress As ProgressItem, timeOutDuration As Double, silentMode As Boolean) As Task(Of Boolean)
        'timeOutDuration is in seconds
        Dim TestResult As Boolean
        Try
            Using WaitCursor = New WaitCursor
                Dim StartTime As DateTime
                Dim TimeoutSource As CancellationTokenSource
                Dim TimeoutTask As Task
                Dim TestTask As Task(Of Boolean)
                ' StartTime actually holds the deadline, timeOutDuration seconds from now.
                StartTime = DateTime.UtcNow.AddSeconds(timeOutDuration)
                TimeoutSource = New CancellationTokenSource()
                TimeoutTask = Task.Run(Async Function()
                                           Try
                                               While DateTime.UtcNow < StartTime AndAlso Not TimeoutSource.IsCancellationRequested
                                                   ' At the start, the time minus the deadline equals
                                                   ' -timeOutDuration, giving 0%. With a 10 s duration
                                                   ' and 5 s elapsed, it gives 100*(1-0.5)=50%, and it
                                                   ' reaches 100% at the deadline, where the loop
                                                   ' stops.
                                                   progress.Progress = 100 * (1 + (DateTime.UtcNow - StartTime).TotalSeconds / timeOutDuration)
                                                   ' Cancelling the token makes the Delay throw, and
                                                   ' the surrounding Catch ends the loop quietly.
                                                   Await Task.Delay(TimeSpan.FromSeconds(0.5), TimeoutSource.Token) ' Update twice a second and check cancellation
                                               End While
                                           Catch ex As Exception
                                               ' Handle any exceptions (e.g., task cancellation)
                                           End Try
                                       End Function,
                                   TimeoutSource.Token)

                ' Run the test task itself
                TestTask = Task.Run(Async Function() As Task(Of Boolean)
                                        Dim ConnectTest As New SQLServerConnectionManager
                                        ' The connection test runs synchronously inside the task,
                                        ' passing the wizard's SQLConnectionSettings.
                                        Return ConnectTest.TestSQLServerConnection(SQLConnectionSettings,
                                                                                   True,
                                                                                   silentMode)
                                    End Function)


                ' Await the test, then stop the timeout loop
                TestResult = Await TestTask
                ' Stopping and awaiting the animation ensures it no longer writes progress after
                ' the caller sets the item to 100.
                TimeoutSource.Cancel()
                Await TimeoutTask
            End Using
        Catch ex As Exception
            ' An exception is logged and TestResult keeps its default of False.
            AppendException2(ex)
        End Try
        ' Return the result of the connection test
        Return TestResult
    End Function

#End Region

End Class
