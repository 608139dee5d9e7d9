' A WPF dialog for editing one scheduled task: a view chosen by task type holds the task's own
' parameters, a crontab editor holds its schedule, a grouped list holds its notification
' subscriptions, and a grid shows its recent run history. The constructor sets the database first
' and then the task, because the task setter calls LoadViewAsync, which builds the type-specific
' view and hands it the database. Setting the subscriptions builds a grouped CollectionViewSource
' for binding. OK validates the view, title, schedule and recipients, writes parameters and
' schedule back onto the task and closes with DialogResult True. Refresh reads the last month of
' this task's events and records timing telemetry.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports GaldeLio.CrontabBuilder6
Imports GaldeLio.Common6.Infrastructure
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data

Public Class EditMyriadTaskWindow
    Inherits Window
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Every public property setter below calls this with its own name so that XAML bindings to the
    ''' window refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
#End Region

    ''' <summary>
    ''' Telemetry helper tied to this window; RunUserHistoryReportAsync sends its timing and item
    ''' count through it.
    ''' </summary>
    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Private ReadOnly _DirectoryDatabase As Directory6.DirectoryDatabase
    Private ReadOnly _CurrentUser As MyriadUser

    Public Sub New(task As MyriadTaskInfo, notificationSubscriptions As List(Of Subscription), myriadDatabase As MyriadDatabase, currentUser As MyriadUser, directoryDatabase As Directory6.DirectoryDatabase)

        ' This call is required by the designer.
        InitializeComponent()

        ' Must come before MyriadTask is assigned, because that setter starts LoadViewAsync, which
        ' copies MyriadDatabase into the new task view.
        Me.MyriadDatabase = myriadDatabase
        ' A null task is replaced by a fresh MyriadTaskInfo, so MyriadTask is never Nothing after
        ' construction.
        If task Is Nothing Then task = New MyriadTaskInfo
        Me.MyriadTask = task
        Me.NotificationSubscriptions = notificationSubscriptions

        _CurrentUser = currentUser
        _DirectoryDatabase = directoryDatabase

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' The first assignment always goes through because the field starts as Nothing; later
            ' assignments only notify when the value differs by Equals.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Private _TaskView As UserControl
    Public Property TaskView As UserControl
        Get
            Return _TaskView
        End Get
        Set(value As UserControl)
            If _TaskView Is Nothing OrElse Not _TaskView.Equals(value) Then
                _TaskView = value
                NotifyPropertyChanged("TaskView")
            End If
        End Set
    End Property

    Private _MyriadTask As MyriadTaskInfo
    Public Property MyriadTask As MyriadTaskInfo
        Get
            Return _MyriadTask
        End Get
        Set(value As MyriadTaskInfo)
            If _MyriadTask Is Nothing OrElse Not _MyriadTask.Equals(value) Then
                _MyriadTask = value

                ' LoadViewAsync is an Async Sub, so the setter returns as soon as the view is
                ' built and the crontab is set; the view's own InitialiseViewAsync may still be
                ' running afterwards.
                LoadViewAsync()

                NotifyPropertyChanged("MyriadTask")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, and the getter rebuilds one if the field was set to Nothing, so
    ''' callers such as OkButton_Click can loop over it without a null check.
    ''' </summary>
    Private _NotificationSubscriptions As New List(Of Subscription)
    Public Property NotificationSubscriptions As List(Of Subscription)
        Get
            If _NotificationSubscriptions Is Nothing Then _NotificationSubscriptions = New List(Of Subscription)
            Return _NotificationSubscriptions
        End Get
        Set(value As List(Of Subscription))
            ' List equality is by reference, so assigning the same list instance does nothing,
            ' while any other list, even one with identical items, rebuilds the grouped view.
            If Not _NotificationSubscriptions.Equals(value) Then
                _NotificationSubscriptions = value
                ' A new CollectionViewSource is created on every change and grouped by each
                ' subscription's NotificationTypeGroupDescription property, so the bound list
                ' shows subscriptions under their notification type.
                Dim view As New CollectionViewSource
                view.GroupDescriptions.Add(New PropertyGroupDescription("NotificationTypeGroupDescription"))
                view.Source = value
                Me.NotificationsCollectionViewSource = view
                NotifyPropertyChanged("NotificationSubscriptions")
            End If
        End Set
    End Property


    Private _NotificationsCollectionViewSource As CollectionViewSource
    Public Property NotificationsCollectionViewSource As CollectionViewSource
        Get
            Return _NotificationsCollectionViewSource
        End Get
        Set(value As CollectionViewSource)
            If _NotificationsCollectionViewSource Is Nothing OrElse Not _NotificationsCollectionViewSource.Equals(value) Then
                _NotificationsCollectionViewSource = value
                NotifyPropertyChanged("NotificationsCollectionViewSource")
            End If
        End Set
    End Property


    Private Sub NotificationSubscriberHelpButton_Click(sender As Object, e As RoutedEventArgs) Handles NotificationSubscriberHelpButton.Click
        Call DbCoreShared.NotificationSubscriberHelp(Me)
    End Sub


    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is only installed when the Telerik theme in use is dark.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub


    Private Sub EditMyriadTaskWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call HelperWpf.SetFrameworkElementCulture(Me)

        ' Primary sort puts the newest events first; RunId ascending breaks ties between events
        ' with the same timestamp.
        RadResultsGrid.SortDescriptors.Add(New Telerik.Windows.Data.SortDescriptor With {.Member = "EventItem.EventDateUtc", .SortDirection = System.ComponentModel.ListSortDirection.Descending})
        RadResultsGrid.SortDescriptors.Add(New Telerik.Windows.Data.SortDescriptor With {.Member = "RunId", .SortDirection = System.ComponentModel.ListSortDirection.Ascending})

        ' Grouping by the RunId column with a descending direction orders the run groups from
        ' highest RunId down, each group keeping the event sort above.
        RadResultsGrid.GroupDescriptors.Add(New Telerik.Windows.Controls.GridView.ColumnGroupDescriptor() With {
                                 .Column = RadResultsGrid.Columns("RunId"),
                                 .SortDirection = System.ComponentModel.ListSortDirection.Descending
                                 })

        HelperWpf.RemoveWindowControlBoxes(Me)
    End Sub


    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Every view that LoadViewAsync creates is used through IMyriadTaskView, which supplies
        ' validation and the parameters object.
        Dim iView = CType(TaskView, IMyriadTaskView)
        ' Both buttons stay disabled while validating; the Finally block re-enables them on every
        ' path, including the early Exit Sub returns that leave the dialog open.
        OkButton.IsEnabled = False
        CancelButton.IsEnabled = False
        Try
            ' Validation failures are signalled by exceptions, caught below and shown through
            ' ReportError, so the dialog stays open with DialogResult unset.
            iView.ValidateTaskParams()

            ' Title is read from the task object itself, while the schedule comes from the crontab
            ' editor.
            If String.IsNullOrWhiteSpace(Me.MyriadTask.Title) Then Throw New ArgumentException(My.Resources.TaskResources.YouMustEnterATitleForThisTaskText)
            If String.IsNullOrWhiteSpace(CronEditorControl.CrontabString) Then Throw New ArgumentException(My.Resources.TaskResources.TheSchedulingSettingsAreNotValidText)

            For Each [sub] In Me.NotificationSubscriptions
                ' Null and blank recipients are removed and the rest trimmed in place on the
                ' subscription objects, so this cleanup remains even if a later check exits.
                [sub].Recipients.RemoveAll(Function(r) String.IsNullOrWhiteSpace((If(r, "")).Trim()))
                [sub].Recipients = [sub].Recipients.Select(Function(r) r.Trim()).ToList()
                ' A subscription with no recipients left is accepted as-is and not checked
                ' further.
                If [sub].Recipients.Count = 0 Then Continue For
                For Each email As String In [sub].Recipients
                    ' The position of the first @ sorts each recipient into one of three cases: 0
                    ' means a leading @, a value of 1 or more means an email address, and -1 means
                    ' it must be a pushover address.
                    Dim atIndex = email.IndexOf("@", StringComparison.CurrentCultureIgnoreCase)
                    If atIndex = 0 Then
                        MessageBox.Show(My.Resources.InternetResources.NotificationsTwitterRecipientsAreNoLongerSupportedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    ElseIf atIndex >= 1 Then
                        If Not ModGeneral.IsInRange(email.IndexOf(".", atIndex + 1, StringComparison.InvariantCultureIgnoreCase), atIndex + 1, email.Length - 2) Then
                            MessageBox.Show(String.Format(My.Resources.InternetResources.NotificationsInvalidEmailAddressesForValueText, EnumFunctions.EnumDescription([sub].NotificationType)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If
                    ElseIf Not email.StartsWith("pushover:", StringComparison.InvariantCultureIgnoreCase) Then
                        MessageBox.Show(String.Format(My.Resources.InternetResources.NotificationsRecipientsMustBeValidPushoverAddressText, EnumFunctions.EnumDescription([sub].NotificationType)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    End If
                Next
            Next

            ' The task's parameters and schedule are only written once every check has passed, so
            ' a rejected save leaves ParamsString and SchedulePattern unchanged.
            Me.MyriadTask.ParamsString = iView.TaskParams.ToJson()
            Me.MyriadTask.SchedulePattern = CronEditorControl.CrontabString

            ' Setting DialogResult on a window shown with ShowDialog closes it and returns True to
            ' the caller.
            Me.DialogResult = True
        Catch ex As Exception
            ReportError(My.Resources.TaskResources.SavingTheTaskDueToIncorrectParametersErrorText, ex, False, True)
        Finally
            OkButton.IsEnabled = True
            CancelButton.IsEnabled = True
        End Try
    End Sub


    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Me.DialogResult = False
    End Sub

    Private _HistoryItems As List(Of EventItemViewModel)
    Public Property HistoryItems As List(Of EventItemViewModel)
        Get
            Return _HistoryItems
        End Get
        Set(value As List(Of EventItemViewModel))
            If _HistoryItems Is Nothing OrElse Not _HistoryItems.Equals(value) Then
                _HistoryItems = value
                NotifyPropertyChanged("HistoryItems")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the editor for the current task type, matching names without regard to case by
    ''' lowercasing both sides; a type not listed leaves newTaskView Nothing, which clears TaskView.
    ''' </summary>
    Private Async Sub LoadViewAsync()
        If MyriadTask Is Nothing Then
            TaskView = Nothing
            Exit Sub
        End If

        Dim newTaskView As IMyriadTaskView = Nothing
        Select Case MyriadTask.TaskType.ToLower()
            Case "CLAutoScheduleMyriadTask".ToLower : newTaskView = New CLAutoScheduleMyriadTaskView(MyriadTask)
            Case "CLUnScheduleMyriadTask".ToLower : newTaskView = New CLUnScheduleMyriadTaskView(MyriadTask)
            Case "ScheduleAdvertsMyriadTask".ToLower : newTaskView = New ScheduleAdvertsMyriadTaskView(MyriadTask)
            Case "RemoveAdvertsFromLogMyriadTask".ToLower : newTaskView = New RemoveAdvertsFromLogMyriadTaskView(MyriadTask)
            Case "ImportMediaMyriadTask".ToLower : newTaskView = New ImportMediaTaskView(MyriadTask)
            Case "LogHourMixdownMyriadTask".ToLower : newTaskView = New LogHourMixdownTaskView(MyriadTask)
            Case "UpdateLogWithListenerRequestsMyriadTask".ToLower : newTaskView = New UpdateLogWithListenerRequestsTaskView(MyriadTask)
            Case "PublishLogHourToMixcloudMyriadTask".ToLower : newTaskView = New PublishLogHourToMixcloudTaskView(MyriadTask)
            Case "PublishItemToMixcloudMyriadTask".ToLower : newTaskView = New PublishToMixcloudTaskView(MyriadTask)
            Case "CLHousekeepingMyriadTask".ToLower : newTaskView = New CLHousekeepingMyriadTaskView(MyriadTask)
            Case "CLDatabaseMaintenanceMyriadTask".ToLower : newTaskView = New CLDatabaseMaintenanceMyriadTaskView(MyriadTask)
            Case "CLReplicateMyriadTask".ToLower : newTaskView = New CLReplicateMyriadTaskView(MyriadTask)
            Case "CopyLogHourMyriadTask".ToLower : newTaskView = New CopyLogHourTaskView(MyriadTask)
            Case "CLExportLogMyriadTask".ToLower : newTaskView = New CLExportLogTaskView(MyriadTask)
            Case "RunProcessMyriadTask".ToLower : newTaskView = New RunProcessMyriadTaskView(MyriadTask)
            Case "HttpRequestMyriadTask".ToLower : newTaskView = New HttpRequestMyriadTaskView(MyriadTask)
            Case "ExportPlayLogsMyriadTask".ToLower : newTaskView = New ExportPlayLogsMyriadTaskView(MyriadTask)
            Case "DeleteMediaItemMyriadTask".ToLower : newTaskView = New DeleteMediaItemMyriadTaskView(MyriadTask)
            Case "CLGenerateAiVoiceLinkMyriadTask".ToLower : newTaskView = New CLGenerateAiVoiceLinkMyriadTaskView(MyriadTask)
            Case "ExportMediaItemMyriadTask".ToLower : newTaskView = New ExportMediaItemMyriadTaskView(MyriadTask)
            Case "WatchMediaMyriadTask".ToLower : newTaskView = New WatchMediaMyriadTaskView(MyriadTask)
        End Select
        If newTaskView IsNot Nothing Then
            newTaskView.MyriadDatabase = Me.MyriadDatabase
            newTaskView.CurrentUser = _CurrentUser
        End If
        ' The interface reference is stored in a UserControl property, so each view class must
        ' also be a UserControl for this assignment to work.
        TaskView = newTaskView
        ' The schedule is copied into the crontab editor before the await, so it is already in
        ' place while the view is still initialising.
        CronEditorControl.CrontabString = Me.MyriadTask.SchedulePattern
        ' The view receives True when the task's Reference is 0, and False for any other
        ' Reference.
        If newTaskView IsNot Nothing Then Await newTaskView.InitialiseViewAsync(MyriadTask.Reference = 0)
    End Sub

    Private Sub RefreshHistoryButton_Click(sender As Object, e As RoutedEventArgs) Handles RefreshHistoryButton.Click
        RunUserHistoryReportAsync()
    End Sub

    Private Async Sub RunUserHistoryReportAsync()
        ' The permission check only applies when the directory has a current user; with no current
        ' user the report runs without it.
        If _DirectoryDatabase.CurrentUser IsNot Nothing AndAlso Not _DirectoryDatabase.CurrentUser.DirectoryPermissions.CanViewUserHistory Then
            MessageBox.Show(My.Resources.DatabaseResources.DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        Dim reportStopwatch = Stopwatch.StartNew

        Dim searchParams As New EventsSearchParams
        ' The search covers from local midnight one month back up to the current time rounded up
        ' to the hour, converted to UTC, and is filtered to this task's Reference.
        searchParams.StartDate = DateTime.Now.Date.AddMonths(-1)
        searchParams.EndDate = ModGeneral.RoundUpToHour(DateTime.Now).ToUniversalTime
        searchParams.TaskId = MyriadTask.Reference

        ' The button is disabled until the read finishes or fails, which prevents overlapping
        ' reports.
        RefreshHistoryButton.IsEnabled = False

        Try
            Dim history = Await _DirectoryDatabase.ReadEventsDisplayAsync(searchParams, False)

            ' Stopping here means the recorded time covers only the database read, not the grid
            ' update that follows.
            reportStopwatch.Stop()
            Me.HistoryItems = history

            Dim props As New Dictionary(Of String, String)
            Dim measures As New Dictionary(Of String, Double)
            reportStopwatch.Stop()
            props.Add("TimeTaken", reportStopwatch.ElapsedMilliseconds.ToString())
            ' The measures dictionary sends the number of rows returned together with the elapsed
            ' milliseconds.
            measures("HistoryItemsCount") = HistoryItems.Count
            _WindowWatcher.TrackEvent("RunUserHistoryReport", props, measures)

        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.ReadingHourStartHistoryFromUserHistoryDatabaseText, ex, False, True)
        Finally
            RefreshHistoryButton.IsEnabled = True
        End Try
    End Sub
End Class
