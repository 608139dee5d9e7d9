' Sets up the main window's startup behaviour and the station, media, report and help commands it
' exposes for binding. Most commands are Prism DelegateCommands built in field initializers. Each
' pairs an execute method with an optional CanExecute method that reads the current user's
' permissions, the database's remote settings or the presence of a station. Station commands take
' an ActiveStationInfo parameter, and several fall back to the first active station when none is
' given. Loading sets the update menu visibility, sets the finished-loading flag, starts the title
' update and may open the version history page. Several handlers record a usage event, tagged with
' how the command was invoked, through the window watcher before doing their work.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Updates
Imports GaldeLio.Common6.UI.Messages
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadSchedule6.Layouts

Partial Friend Class MainWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements GongSolutions.Wpf.DragDrop.IDropTarget
    Implements IMainWindow

    ''' <summary>
    ''' Shared by the OpenLogView, OpenMediaGridView, EditClockAssignments and StationRules handlers
    ''' to record named usage events with a caller-type property.
    ''' </summary>
    Private _WindowWatcher As New WindowWatcher(Me)

    ''' <summary>
    ''' The close and account commands are disabled whenever their CanExecute method returns False;
    ''' the preferences command has no predicate, so Prism always treats it as executable.
    ''' </summary>
    Private _CloseStationCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.CloseStationAsync, AddressOf Me.CanExecuteCloseStation)
    Private _DisplayPreferencesCommand As New DelegateCommand(AddressOf Me.DisplayPreferences)
    Private _ManageMyAccountCommand As New DelegateCommand(AddressOf Me.ManageMyAccountAsync, AddressOf Me.CanManageMyAccount)

#Region " Form Related Events "

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        HelperWpf.SetFrameworkElementCulture(Me)

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is installed only in the dark theme, and before the base call, so it
        ' is already in place when the base class raises SourceInitialized to other handlers.
        If TelerikMethods.Current.IsDarkTheme Then
            ' Fix window background colour
            BackgroundColourManager.HookWindowForBackground(Me)
        End If

        MyBase.OnSourceInitialized(e)

    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        EnterMethod()

        ' When update settings are absent, both update menu entries keep their XAML visibility;
        ' otherwise they are shown or collapsed together according to IsEnabled.
        If PlayoutSettings.Updates IsNot Nothing Then
            With PlayoutSettings.Updates.Settings
                CheckForUpdatesMenuSeparator.Visibility = If(.IsEnabled, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
                CheckForUpdatesMenuItem.Visibility = If(.IsEnabled, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
            End With
        End If

        ' Set before the title update and version check, so anything that reads the flag from here
        ' on treats loading as finished.
        _FinishedLoading = True

        ' Started with Call and not awaited, so the version history check below runs without
        ' waiting for the title to change.
        Call DesktopAppShared.UpdateWindowTitleAsync(Me)

        ' False lets the registry mode decide whether the page opens at startup, whereas the menu
        ' item forces it.
        DisplayVersionHistoryInformation(False)

        ExitMethod()

    End Sub

    Public ReadOnly Property LayoutManager As Layouts.LayoutManager Implements IMainWindowBasic.LayoutManager
        Get
            ' Returns the application-wide instance, so every window reading this property shares
            ' a single layout manager.
            Return My.Application.LayoutManager
        End Get
    End Property

#End Region

#Region " Program Commands "

    Private Sub FileExitMenu_Click(sender As Object, e As RoutedEventArgs) Handles FileExitMenu.Click
        ' Any exception raised while closing, including one from a Closing handler, is swallowed,
        ' so the menu click never shows an error.
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub StationAttributesMenu_Click(sender As Object, e As RoutedEventArgs) Handles StationAttributesMenu.Click
        ExecuteEditDatabaseAttributesAsync(ActiveStation)

    End Sub

    Private Sub MyriadTasksMenu_Click(sender As Object, e As RoutedEventArgs) Handles MyriadTasksMenu.Click
        My.Application.DisplayMyriadTasksWindow(Me)

    End Sub

    Private Sub OpenRecycleBinFolderMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles OpenRecycleBinFolderMenuItem.Click
        ' The recycle folder is the "Recycle" subfolder of the shared media file location.
        Dim recycleFolderPath As String = Path.Combine(My.Application.SharedSettings.FileLocations.Media, "Recycle")

        Try
            ' The folder path is handed to Process.Start so the shell opens it.
            Process.Start(recycleFolderPath)

        Catch ex As Exception
            ' A missing folder or a shell failure is reported with the path in the message instead
            ' of propagating out of the click handler.
            ReportError(String.Format(My.Resources.PlayoutStringResources.OpeningRecycleFolderValueText, recycleFolderPath), ex, False)

        End Try

    End Sub

    Private Sub VersionHistoryMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles VersionHistoryMenuItem.Click
        DisplayVersionHistoryInformation(True)

    End Sub

    ''' <summary>
    ''' Opens the bundled version history page when forced or when the registry mode allows it, and
    ''' records the file's write time so that mode 1 shows each new page only once.
    ''' </summary>
    Private Sub DisplayVersionHistoryInformation(forceDisplay As Boolean)
        Dim fileName As String = My.Application.Info.DirectoryPath + "\Docs\MyriadSchedule6VersionHistory.html"

        Try
            Dim lastUpdateDateUtc As Date = File.GetLastWriteTimeUtc(fileName)

            If forceDisplay = False Then
                ' Registry mode 0 never shows the page at startup, 1 shows it only when the file
                ' is newer than the last recorded time, and 2 shows it at every startup. Any other
                ' value leaves forceDisplay False, and 1 is passed as the last argument to the
                ' read.
                Select Case BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKLM, SharedSettings.SharedHkcuRegistryKeyBase, "ShowVersionHistoryOnStartup", 1)
                    Case 0
                        forceDisplay = False
                    Case 1
                        ' The 2-second tolerance absorbs small timestamp differences. For example,
                        ' with 10:00:00 stored, a file written at 10:00:01 gives a threshold of
                        ' 10:00:02, so the page is not shown; a file written at 10:00:03 is shown.
                        If lastUpdateDateUtc > Date.SpecifyKind(My.Settings.LastVersionInformationDateUtc, DateTimeKind.Utc).AddSeconds(2) Then
                            forceDisplay = True
                        End If
                    Case 2
                        forceDisplay = True
                End Select
            End If

            If forceDisplay Then
                ' A failure to launch the page is ignored, but the write time is still saved
                ' below, so mode 1 will not try the same page again on the next start.
                Try
                    Process.Start(fileName)
                Catch ex As Exception

                End Try
                My.Settings.LastVersionInformationDateUtc = lastUpdateDateUtc
                My.Settings.Save()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Station Management "

#Region " EditStationStationSettings "

    ''' <summary>
    ''' Like the other station commands here, this takes the station as its parameter, and its
    ''' button is disabled while no station is supplied.
    ''' </summary>
    Private _EditStationStationSettingsCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ExecuteEditStationStationSettingsAsync,
                                                                                              AddressOf Me.CanExecuteEditStationStationSettings)
    Public ReadOnly Property EditStationStationSettingsCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _EditStationStationSettingsCommand
        End Get
    End Property

    Private Function CanExecuteEditStationStationSettings(item As ActiveStationInfo) As Boolean
        If item Is Nothing Then Return False
        ' If the user, the permission set or the General section is Nothing, the comparison yields
        ' Nothing, which If treats as False, so missing permissions disable the command.
        If CurrentUser?.MyriadPermissions?.General?.CanEditDatabaseSettings = True Then Return True
        Return False
    End Function

#End Region
#Region " EditDatabaseAttributes "

    Private _EditDatabaseAttributesCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ExecuteEditDatabaseAttributesAsync,
                                                                                              AddressOf Me.CanExecuteEditDatabaseAttributes)
    Public ReadOnly Property EditDatabaseAttributesCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _EditDatabaseAttributesCommand
        End Get
    End Property

    Private Function CanExecuteEditDatabaseAttributes(item As ActiveStationInfo) As Boolean
        If item Is Nothing Then Return False
        ' Uses the same null-safe check as the station settings command, but gated on the station
        ' attributes permission.
        If CurrentUser?.MyriadPermissions?.General?.CanEditStationAttributes = True Then Return True
        Return False
    End Function

#End Region
#Region " ReloadStationSettings "

    Private _ReloadStationSettingsCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ExecuteReloadStationSettings,
                                                                                              AddressOf Me.CanExecuteReloadStationSettings)
    Public ReadOnly Property ReloadStationSettingsCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _ReloadStationSettingsCommand
        End Get
    End Property

    Private Function CanExecuteReloadStationSettings(item As ActiveStationInfo) As Boolean
        ' Only a station is required; reloading needs no permission.
        Return item IsNot Nothing
    End Function

    Private Sub ExecuteReloadStationSettings(activeStation As ActiveStationInfo)
        If activeStation Is Nothing Then Exit Sub

        ' The station settings are refreshed from the database first, so the smart info setup and
        ' item counts below work from the new values.
        MyriadDatabase.RefreshStationSettings(activeStation.StationInfo.StationId, False)
        LoadStationSettings(activeStation)
        ' Item counts are read by the family station id rather than the station's own id.
        My.Application.MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(activeStation.StationInfo.FamilyStationId, False)
        ' Reloaded settings can change what is allowed, so every delegate command on the window
        ' re-evaluates CanExecute.
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)

        ' The confirmation appears only after all reload steps have returned.
        MessageBox.Show(My.Resources.PlayoutStringResources.StationSettingsReloadedFromDatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

    End Sub

    Private Sub LoadStationSettings(activeStation As ActiveStationInfo)
        ' Update the smart info settings
        If activeStation Is Nothing Then Exit Sub
        ' Exits quietly when the application has no smart info engines.
        If My.Application.SmartInfoEngines Is Nothing Then Exit Sub

        ' ToList snapshots the engine values before iterating, ?. skips null entries, and each
        ' engine re-runs its internet service setup with False.
        My.Application.SmartInfoEngines.Engines.Values.ToList.ForEach(Sub(se) se?.SetupInternetServices(False))
    End Sub

#End Region
#Region " Replicate "

    Private _ReplicateCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.Replicate,
                                                                                      AddressOf Me.CanReplicate)
    Public ReadOnly Property ReplicateCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _ReplicateCommand
        End Get
    End Property

    Private Function CanReplicate(item As ActiveStationInfo) As Boolean
        ' The item is ignored: the command is enabled whenever remote playout connection is on,
        ' even with no station, which is why Replicate has a fallback id.
        If _MyriadDatabase?.DatabaseSettings?.Remote?.ConnectToRemotePlayout = True Then Return True
        Return False
    End Function

    Private Sub Replicate(item As ActiveStationInfo)
        ' With no station, or a station without StationInfo, this uses the application's first
        ' active station id. Unlike BrowseRemoteMedia, it does not clamp that id.
        Dim theStationId As Integer = If(item?.StationInfo IsNot Nothing, item.StationInfo.StationId, My.Application.GetFirstActiveStationId)
        Call DesktopAppShared.ReplicateAsync(Me, theStationId)
    End Sub

#End Region
#Region " BrowseRemoteMedia "

    Private _BrowseRemoteMediaCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.BrowseRemoteMedia,
                                                                                              AddressOf Me.CanBrowseRemoteMedia)
    Public ReadOnly Property BrowseRemoteMediaCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _BrowseRemoteMediaCommand
        End Get
    End Property

    Private Function CanBrowseRemoteMedia(item As ActiveStationInfo) As Boolean
        ' If(..., False) turns the Nothing produced by a broken settings chain into False, so a
        ' missing remote section disables browsing.
        If Not If(_MyriadDatabase?.DatabaseSettings?.Remote?.ConnectToRemotePlayout, False) Then Return False
        If CurrentUser?.MyriadPermissions?.General Is Nothing Then Return False
        ' Either database-settings or station-attributes permission is enough.
        Return CurrentUser.MyriadPermissions.General.CanEditDatabaseSettings = True OrElse CurrentUser.MyriadPermissions.General.CanEditStationAttributes = True
    End Function

    Private Sub BrowseRemoteMedia(item As ActiveStationInfo)
        ' Max keeps the fallback id at zero or above; for example, a fallback of -1 is sent as 0.
        Dim theStationId As Integer = If(item?.StationInfo IsNot Nothing, item.StationInfo.StationId, Max(My.Application.GetFirstActiveStationId, 0))
        DesktopAppShared.BrowseRemoteMediaAsync(Me, theStationId)
    End Sub

#End Region
#Region " EditClockAssignments "

    Private _EditClockAssignmentsCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.EditClockAssignments,
                                                                                              AddressOf Me.CanExecuteEditClockAssignments)
    Public ReadOnly Property EditClockAssignmentsCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _EditClockAssignmentsCommand
        End Get
    End Property

    Private Function CanExecuteEditClockAssignments(station As ActiveStationInfo) As Boolean
        If station Is Nothing Then Return False
        If CurrentUser?.MyriadPermissions?.General?.CanEditScheduleClocks = True Then Return True
        Return False
    End Function

    Private Sub EditClockAssignments(station As ActiveStationInfo)
        ' The caller type is worked out from the current stack trace, so the event records how the
        ' command was invoked; it is tracked even when no station is passed.
        Dim callerTypeEnum As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim eventDictionary As New Dictionary(Of String, String)
        eventDictionary.Add("callerType", callerTypeEnum.ToString)
        _WindowWatcher.TrackEvent("EditClockAssignments", eventDictionary, Nothing)

        ' Unlike StationRules, a missing station is replaced with the first active station rather
        ' than aborting. This matters only for direct Execute calls, because CanExecute already
        ' rejects Nothing.
        If station Is Nothing Then station = FirstActiveStation

        ' Started without awaiting, so the command returns while the editor is still being shown.
        Call StationManagement.EditClockAssignmentsAsync(Me, station)

    End Sub

#End Region
#Region " Station Rules "

    Private _StationRulesCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.StationRules,
                                                                                         AddressOf Me.CanStationRules)
    Public ReadOnly Property StationRulesCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _StationRulesCommand
        End Get
    End Property

    Private Function CanStationRules(station As ActiveStationInfo) As Boolean
        If station Is Nothing Then Return False
        ' Gated on the same clock-editing permission as clock assignments.
        If CurrentUser?.MyriadPermissions?.General?.CanEditScheduleClocks = True Then Return True
        Return False

    End Function

    Private Sub StationRules(station As ActiveStationInfo)
        Dim callerTypeEnum As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim eventDictionary As New Dictionary(Of String, String)
        eventDictionary.Add("callerType", callerTypeEnum.ToString)
        _WindowWatcher.TrackEvent("StationRules", eventDictionary, Nothing)

        ' The usage event has already been recorded even when this exits for lack of a station.
        If station Is Nothing Then Exit Sub

        Call StationManagement.ShowStationRulesBrowserAsync(Me, station)
    End Sub

#End Region

#Region " OpenLogView "

    Private _OpenLogViewCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.OpenLogView,
                                                                                        AddressOf Me.CanOpenLogView)
    Public ReadOnly Property OpenLogViewCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _OpenLogViewCommand
        End Get
    End Property

    Private Function CanOpenLogView(item As ActiveStationInfo) As Boolean
        Return item IsNot Nothing
    End Function

    Private Sub OpenLogView(item As ActiveStationInfo)
        Dim callerTypeEnum As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim eventDictionary As New Dictionary(Of String, String)
        eventDictionary.Add("callerType", callerTypeEnum.ToString)
        _WindowWatcher.TrackEvent("OpenLogView", eventDictionary, Nothing)

        ' Dereferences item.StationInfo directly and relies on CanOpenLogView having excluded
        ' Nothing; the view opens at the current UTC time.
        My.Application.StationDisplayLogViewEventHandler(Me, New IViewTileLogEditable.DisplayLogViewEventArgs(MyriadDatabase, item.StationInfo.StationId, Date.UtcNow))
    End Sub

#End Region
#Region " OpenAdditionalLogView "

    Private _OpenAdditionalLogViewCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.OpenAdditionalLogView,
                                                                                                  AddressOf Me.CanOpenAdditionalLogView)
    Public ReadOnly Property OpenAdditionalLogViewCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _OpenAdditionalLogViewCommand
        End Get
    End Property

    Private Function CanOpenAdditionalLogView(item As ActiveStationInfo) As Boolean
        ' The feature check comes first, so without schedule pro features the command stays
        ' disabled even when a station is selected.
        If Not HasScheduleProFeatures Then Return False
        Return item IsNot Nothing
    End Function

    Private Sub OpenAdditionalLogView(item As ActiveStationInfo)
        ' Passes the same arguments as OpenLogView, but flagged to open as an additional window,
        ' and records no usage event.
        My.Application.StationDisplayLogViewEventHandler(Me, New IViewTileLogEditable.DisplayLogViewEventArgs(MyriadDatabase, item.StationInfo.StationId, Date.UtcNow) With {.OpenAsAdditionalWindow = True})
    End Sub

    Private Sub OpenAdditionalLogViewButton_Click(sender As Object, e As RoutedEventArgs) Handles OpenAdditionalLogViewButton.Click
        ' Marking the click handled stops the routed event from bubbling to parent elements.
        e.Handled = True

        ' Execute does not run CanOpenAdditionalLogView first. OpenAdditionalLogView dereferences
        ' the station, so nothing is opened without one.
        If ActiveStation IsNot Nothing Then OpenAdditionalLogViewCommand.Execute(ActiveStation)

    End Sub

#End Region
#Region " OpenMediaGridView "

    ''' <summary>
    ''' Created without a CanExecute method, so the media grid command is always enabled.
    ''' </summary>
    Private _OpenMediaGridViewCommand As New DelegateCommand(AddressOf Me.OpenMediaGridView)
    Public ReadOnly Property OpenMediaGridViewCommand() As DelegateCommand
        Get
            Return _OpenMediaGridViewCommand
        End Get
    End Property

    Private Sub OpenMediaGridView()
        Dim callerTypeEnum As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim eventDictionary As New Dictionary(Of String, String)
        eventDictionary.Add("callerType", callerTypeEnum.ToString)
        _WindowWatcher.TrackEvent("OpenMediaGridView", eventDictionary, Nothing)

        ' Uses the selected station, or else the first active attributes station id, clamped to
        ' zero or above. Note that this differs from the fallback used by Replicate.
        Dim stationId As Integer = Max(If(ActiveStation IsNot Nothing, ActiveStation.StationInfo.StationId, My.Application.GetFirstActiveAttributesStationId), 0)

        My.Application.DisplayMediaGridViewEventHandler(Me, New IViewTileMediaEditable.DisplayMediaGridViewEventArgs(MyriadDatabase, stationId, 0))
    End Sub

#End Region
#Region " ScheduleLog "

    ''' <summary>
    ''' ScheduleLog and UnScheduleLog share CanScheduleLog, so the two commands are always enabled
    ''' or disabled together.
    ''' </summary>
    Private _ScheduleLogCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ScheduleLog, AddressOf Me.CanScheduleLog)

    Public ReadOnly Property ScheduleLogCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _ScheduleLogCommand
        End Get
    End Property

#End Region
#Region " UnScheduleLog "

    Private _UnScheduleLogCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.UnScheduleLog, AddressOf Me.CanScheduleLog)

#End Region

#Region " EditPlayoutSettings "

    ''' <summary>
    ''' An auto-property initialized once per window; its command parameter is a MainWindow rather
    ''' than a station.
    ''' </summary>
    Public ReadOnly Property PlayoutSettingsCommand As New DelegateCommand(Of MainWindow)(AddressOf Me.ExecuteEditPlayoutSettings, AddressOf Me.CanExecuteEditPlayoutSettings)

#End Region

#Region " EditMediaEngineSettings "

    ''' <summary>
    ''' Built the same way as PlayoutSettingsCommand, with its own execute and CanExecute pair.
    ''' </summary>
    Public ReadOnly Property MediaEngineSettingsCommand As New DelegateCommand(Of MainWindow)(AddressOf Me.ExecuteEditMediaEngineSettings, AddressOf Me.CanExecuteEditMediaEngineSettings)

#End Region

#End Region

#Region " Licensing Management "
#Region " DisplayLicensing "

    Private _DisplayLicensingCommand As New DelegateCommand(AddressOf Me.DisplayLicenseManager, AddressOf Me.CanDisplayLicenseManager)

#End Region
#End Region

#Region " Media Management "

    Private _DisplayMediaBrowserCommand As New DelegateCommand(AddressOf Me.DisplayMediaBrowser)

    Private _OpenImportWizardCommand As New DelegateCommand(AddressOf Me.OpenImportWizard, AddressOf Me.CanOpenImportWizard)

    ''' <summary>
    ''' Shares CanOpenImportWizard, so the metadata wizard is available exactly when the import
    ''' wizard is.
    ''' </summary>
    Private _OpenUpdateMediaMetadataWizardCommand As New DelegateCommand(AddressOf Me.OpenUpdateMediaMetadataWizard, AddressOf Me.CanOpenImportWizard)

#Region " DisplaySmartInfoWindow "

    Private _DisplaySmartInfoWindowCommand As New DelegateCommand(AddressOf Me.DisplaySmartInfoWindow, AddressOf Me.CanDisplaySmartInfoWindow)

#End Region
#Region " DisplayMediaInfoWindow "

    Private _DisplayMediaInfoWindowCommand As New DelegateCommand(AddressOf Me.DisplayMediaInfoWindow, AddressOf Me.CanDisplayMediaInfoWindow)

#End Region
#Region " DisplayManageMediaInfo "

    Private _DisplayManageMediaInfoCommand As New DelegateCommand(AddressOf Me.DisplayManageMediaInfoAsync, AddressOf Me.CanDisplayManageMediaInfo)

#End Region

#End Region

#Region " Advert Management "

    Private _DisplayAdvertManagementCommand As New DelegateCommand(AddressOf Me.DisplayAdvertManagement, AddressOf Me.CanDisplayAdvertManagement)

#End Region

#Region " Information Management "
#Region " DisplayPlayLogsReport "

    ''' <summary>
    ''' Report commands created without a CanExecute method, like this one, are always enabled.
    ''' </summary>
    Private _DisplayPlayLogsReportCommand As New DelegateCommand(AddressOf Me.DisplayPlayLogsReport)

#End Region
#Region " DisplayLogAnalysis "

    Private _DisplayLogAnalysisCommand As New DelegateCommand(AddressOf Me.DisplayLogAnalysis, AddressOf Me.CanDisplayLogAnalysis)

#End Region
#Region " DisplayMostPlayedItemsReport "

    ''' <summary>
    ''' The parameter is a nullable item type, so a binding may pass Nothing as well as a specific
    ''' type.
    ''' </summary>
    Private _DisplayMostPlayedItemsReportCommand As New DelegateCommand(Of MyriadItemTypes?)(AddressOf Me.DisplayMostPlayedItemsReport)
#End Region
#Region " ShowItemHistories "

    Private _ShowItemHistoriesCommand As New DelegateCommand(AddressOf Me.ShowItemHistories)

#End Region
#Region " DisplayGraphicalMediaStatistics "

    Private _DisplayGraphicalMediaStatisticsCommand As New DelegateCommand(AddressOf Me.DisplayGraphicalMediaStatistics)
#End Region
#Region " DisplayMediaFutureMoves "

    Private _DisplayMediaFutureMovesCommand As New DelegateCommand(AddressOf Me.DisplayMediaFutureMoves, AddressOf Me.CanDisplayMediaFutureMoves)

#End Region
#Region " DisplayMediaReport "

    Private _DisplayMediaReportCommand As New DelegateCommand(AddressOf Me.DisplayMediaReport, AddressOf Me.CanExecuteDisplayMediaReport)

#End Region
#Region " RunScheduledLogListenerRequestsReport "

    Private _RunScheduledLogListenerRequestsReportCommand As New DelegateCommand(AddressOf Me.ExecuteRunScheduledLogListenerRequestsReport, AddressOf Me.CanExecuteRunScheduledLogListenerRequestsReport)

#End Region
#Region " RunScheduleWarningsReport "

    Private _RunScheduleWarningsReportCommand As New DelegateCommand(AddressOf Me.ExecuteRunScheduleWarningsReport, AddressOf Me.CanExecuteRunScheduleWarningsReport)

#End Region
#Region " RunTopSongRuleFails "

    Private _RunTopSongRuleFailsReportCommand As New DelegateCommand(AddressOf Me.RunTopSongRuleFailsReport, AddressOf Me.CanRunTopSongRuleFailsReport)

#End Region
#Region " RunTopLinkRuleFails "

    Private _RunTopLinkRuleFailsReportCommand As New DelegateCommand(AddressOf Me.RunTopLinkRuleFailsReport, AddressOf Me.CanRunTopLinkRuleFailsReport)

#End Region
#Region " RunClockAssignmentReport "

    Private _RunClockAssignmentReportCommand As New DelegateCommand(AddressOf Me.RunClockAssignmentReport, AddressOf Me.CanRunClockAssignmentReport)

#End Region
#Region " RunDuplicateMediaReport "

    Private _RunDuplicateMediaReportCommand As New DelegateCommand(AddressOf Me.ExecuteRunDuplicateMediaReport)
#End Region
#Region " RunScheduleSummaryReport "

    Private _RunScheduleSummaryReportCommand As New DelegateCommand(AddressOf Me.ExecuteRunScheduleSummaryReport)
#End Region
#Region " RunScheduleDiscrepanciesReportCommand "

    Private _RunScheduleDiscrepanciesReportCommand As New DelegateCommand(AddressOf Me.ExecuteRunScheduleDiscrepanciesReport, AddressOf Me.CanExecuteRunScheduleDiscrepanciesReport)

#End Region
#Region " RunAiVoiceLinkCreationReportCommand "

    Private _RunAiVoiceLinkCreationReportCommand As New DelegateCommand(AddressOf Me.ExecuteAiVoiceLinkCreationReport, AddressOf Me.CanExecuteAiVoiceLinkCreationReport)

#End Region
#Region " RunScheduledHourInfoReportCommandd "

    Private _RunScheduledHourInfoReportCommand As New DelegateCommand(AddressOf Me.RunScheduledHourInfoReport, AddressOf Me.CanExecuteRunScheduledHourInfoReport)

#End Region
#End Region

#Region " Help "

    Private _CheckForUpdatesCommand As New DelegateCommand(AddressOf Me.CheckForUpdatesAsync)

#End Region

#Region " TaskManagement "

    ''' <summary>
    ''' Created once with the window and exposed read-only, so bindings always see the same task
    ''' collection.
    ''' </summary>
    Public ReadOnly Property ActiveTasks As New ActiveTasks

#Region " HideDemoPack "

    Private _HideDemoPackBarCommand As New DelegateCommand(AddressOf Me.HideDemoPackBar)
#End Region
#Region " NeverShowDemoBar "

    Private _NeverShowDemoBarCommand As New DelegateCommand(AddressOf Me.NeverShowDemoBar)
#End Region
#Region " Download "

    ''' <summary>
    ''' The demo pack commands have no CanExecute methods, so they stay enabled whenever their
    ''' controls are shown.
    ''' </summary>
    Private _DownloadDemoPackCommand As New DelegateCommand(AddressOf Me.DownloadDemoPackAsync)

#End Region

#End Region

#Region " LiveReadScripts "

    ''' <summary>
    ''' Takes the live read script to show as its parameter and is always enabled.
    ''' </summary>
    Private _ShowLiveReadScriptCommand As New DelegateCommand(Of MyriadDatabaseBase.LiveReadScriptInfo)(AddressOf Me.ExecuteShowLiveReadScript)

#End Region

#Region " AddNew "

    ''' <summary>
    ''' All three add-new commands share CanAddNewItem, so song, link and advert creation are
    ''' enabled together for a given station.
    ''' </summary>
    Private _AddNewSongCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf AddNewSong, AddressOf CanAddNewItem)
    Private _AddNewLinkCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf AddNewLink, AddressOf CanAddNewItem)
    Private _AddNewAdvertCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf AddNewAdvert, AddressOf CanAddNewItem)

#End Region

#Region " ShowCategoryDecks "

#Region " SongCategories "

    ''' <summary>
    ''' Song and link category deck commands share CanShowCategoryDecks and differ only in their
    ''' execute methods.
    ''' </summary>
    Private _ShowSongCategoryDecksCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ShowSongCategoryDecks, AddressOf Me.CanShowCategoryDecks)

#End Region
#Region " LinkCategories "

    Private _ShowLinkCategoryDecksCommand As New DelegateCommand(Of ActiveStationInfo)(AddressOf Me.ShowLinkCategoryDecks, AddressOf Me.CanShowCategoryDecks)

#End Region

#End Region

End Class
