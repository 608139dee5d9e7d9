' Serves the main window's command handlers, each a read-only DelegateCommand property that
' returns its backing field, along with CanExecute and Execute methods that open the matching
' window or report. The commands cover log scheduling, media engine settings, licensing, media
' browsing, SmartInfo, advert management and station and log reports. Many handlers first record a
' telemetry event through _WindowWatcher, tagged with the caller type found by walking a fresh
' StackTrace. Most handlers resolve a station id from ActiveStation and fall back to an
' application-level id. The class also acts as a drag-drop target that switches tabs while the
' user drags over them.
Imports System.ComponentModel
Imports GongSolutions.Wpf.DragDrop
Imports Azure.Core
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MediaItemPermissions
Imports GaldeLio.MyriadDatabaseCore6.Preferences
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Adverts
Imports GaldeLio.MyriadDatabaseCore6.UI.Logs
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls
Imports Prism.Commands
Imports System.DateTime
Imports System.Windows.Markup
Imports GaldeLio.MyriadDatabaseCore6.UI.Stations
Imports GaldeLio.Common6

Partial Class MainWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IDropTarget
    Implements IMainWindow



#Region " Fields "

#End Region

#Region " Log Tasks "

    ''' <summary>
    ''' Only an explicit False for CanMassEditLog blocks scheduling. If CurrentUser,
    ''' MyriadPermissions or Log is Nothing, the chain gives Nothing, the If test fails, and the
    ''' result depends only on whether a station item was passed.
    ''' </summary>
    Private Function CanScheduleLog(item As ActiveStationInfo) As Boolean
        If CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog = False Then Return False
        Return (item IsNot Nothing)
    End Function

    ''' <summary>
    ''' Opens the shared schedule-log window in Schedule mode for the item's database and station,
    ''' passing Nothing for the two remaining event-args values. The caller type is taken from the
    ''' current stack so the telemetry event shows which UI element ran the command.
    ''' </summary>
    Private Sub ScheduleLog(item As ActiveStationInfo)
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(ScheduleLog), dict, Nothing)
        My.Application.ShowScheduleLogWindow(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs(ScheduleLogViewModeEnum.Schedule, item.MyriadDatabase, item.StationInfo.StationId, Nothing, Nothing), True)
    End Sub

    Public ReadOnly Property UnScheduleLogCommand() As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _UnScheduleLogCommand
        End Get
    End Property
    ''' <summary>
    ''' Mirrors ScheduleLog and differs only in the UnSchedule view mode. Both rely on item being
    ''' non-null, which CanScheduleLog ensures when it is used as their CanExecute.
    ''' </summary>
    Private Sub UnScheduleLog(item As ActiveStationInfo)
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(UnScheduleLog), dict, Nothing)
        My.Application.ShowScheduleLogWindow(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs(ScheduleLogViewModeEnum.UnSchedule, item.MyriadDatabase, item.StationInfo.StationId, Nothing, Nothing), True)
    End Sub

#End Region

#Region " Playout Settings "
    Private Function CanExecuteEditPlayoutSettings() As Boolean
        Return True
    End Function


#End Region

#Region " Media Engine Settings "

    Private Function CanExecuteEditMediaEngineSettings() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds the settings dialog parameters from the running media engine. Remote player lists are
    ''' copied only when the engine uses remote players, and the auto-player flag is OR-ed into any
    ''' existing flags only when that feature is allowed.
    ''' </summary>
    Private Sub ExecuteEditMediaEngineSettings()
        Dim params As New MediaEngineSettingsWindow.SettingsWindowParams
        With My.Application.MediaEngine
            If .PlayersType = MediaEngine.PlayerTypeEnum.Remote Then
                params.RemotePlayers = .Settings.Players
                params.RemotePlayerOrders = .Settings.PlayerOrders
            End If
        End With
        If My.Application.AllowedFeatures.AutoPlayer = True Then params.Flags = params.Flags Or MediaEngineSettingsWindow.DisplaySettingsFlags._IsAllowedAutoPlayer
        ' The dialog loads the profile for the Schedule application type, using the media engine's
        ' current profile name.
        Dim win As New MediaEngineSettingsWindow(MediaEngineSettings.LoadProfileAppTypeEnum.MyriadSchedule, params, My.Application.MediaEngine.Settings.ProfileName, "")
        win.Owner = Me
        ' ShowDialog returns a nullable Boolean, so the follow-up runs only on an explicit True
        ' (saved), not on False or Nothing.
        If win.ShowDialog = True Then
            ' The directory event is posted only when a directory database exists. It is started
            ' asynchronously and not awaited, so the restart notice appears straight away.
            If My.Application.DirectoryDatabase IsNot Nothing Then
                My.Application.AddEventToDirectoryAsync(New EventItem(2001, 2, "", DirectoryEventStatusEnum.Success))
            End If
            MessageBox.Show(Localisation.My.Resources.GeneralResources.YouMayNeedToRestartThisApplicationText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

#End Region

#Region " Licensing "

    Public ReadOnly Property DisplayLicensingCommand() As DelegateCommand
        Get
            Return _DisplayLicensingCommand
        End Get
    End Property


    ''' <summary>
    ''' Needs a signed-in user. The permission chain may give Nothing, which converts to False when
    ''' returned as Boolean, so a missing permission set hides the license manager.
    ''' </summary>
    Private Function CanDisplayLicenseManager() As Boolean
        If CurrentUser Is Nothing Then Return False
        Return CurrentUser?.MyriadPermissions?.General?.CanEditApplicationSettings
    End Function

    ''' <summary>
    ''' Shows the license details modally and checks the result only after the dialog closes.
    ''' </summary>
    Private Sub DisplayLicenseManager()
        Dim win As New LicenseDetailsWindow(My.Application.LicenseManager, My.Application.LicensedAppDetails)
        win.Owner = Me
        win.ShowDialog()
        If My.Application?.LicenseManager IsNot Nothing Then
            ' A license type of None after the dialog ends the application with exit code 97.
            ' ExitInProgress is set before Shutdown is called.
            If My.Application.LicenseManager.LicenseType = LicenseTypeEnum.None Then
                My.Application.ExitInProgress = True
                Application.Current.Shutdown(97)
            End If
        End If
    End Sub

#End Region

#Region " Media Explorer "

    Public ReadOnly Property DisplayMediaBrowserCommand() As DelegateCommand
        Get
            Return _DisplayMediaBrowserCommand
        End Get
    End Property

    ''' <summary>
    ''' The station id comes from the active station if there is one, otherwise from
    ''' GetFirstActiveStationId. Max clamps the id at 0, so a fallback of -1 becomes 0. The browser
    ''' opens on media content with the current user's permissions.
    ''' </summary>
    Private Sub DisplayMediaBrowser()
        Dim StationId As Integer = Max(If(Me.ActiveStation?.StationInfo?.StationId, My.Application.GetFirstActiveStationId), 0)
        DbCoreUIShared.ShowSharedMediaBrowser(My.Application.MyriadDatabase, StationId, My.Application.CurrentUser, Me, 0, MediaContentTypesEnum.Media)
    End Sub

    Public ReadOnly Property OpenImportWizardCommand() As DelegateCommand
        Get
            Return _OpenImportWizardCommand
        End Get
    End Property

    ''' <summary>
    ''' The import wizard needs a database and at least one media write range for the user. An empty
    ''' WriteRanges list disables the command.
    ''' </summary>
    Private Function CanOpenImportWizard() As Boolean
        If MyriadDatabase Is Nothing Then Return False
        If CurrentUser?.MyriadPermissions Is Nothing Then Return False
        Return (CurrentUser.MyriadPermissions.MediaItems.WriteRanges.Count > 0)
    End Function

    Public ReadOnly Property OpenUpdateMediaMetadataWizardCommand() As DelegateCommand
        Get
            Return _OpenUpdateMediaMetadataWizardCommand
        End Get
    End Property

#End Region

#Region " SmartInfo "

    Public ReadOnly Property DisplaySmartInfoWindowCommand() As DelegateCommand
        Get
            Return _DisplaySmartInfoWindowCommand
        End Get
    End Property

    Private Function CanDisplaySmartInfoWindow() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Uses FirstActiveStation rather than ActiveStation, and does nothing when that station or its
    ''' info is missing.
    ''' </summary>
    Private Sub DisplaySmartInfoWindow()
        If FirstActiveStation?.StationInfo IsNot Nothing Then
            DesktopAppShared.DisplaySmartInfoWindow(Me, New IViewTileSmartInfoSource.DisplaySmartInfoItemEventArgs(IViewTileSmartInfoSource.DisplaySmartInfoItemEventArgs.DisplaySmartInfoItemOptionsEnum.Station, FirstActiveStation.StationInfo.StationId, Nothing))
        End If
    End Sub

    Public ReadOnly Property DisplayMediaInfoWindowCommand() As DelegateCommand
        Get
            Return _DisplayMediaInfoWindowCommand
        End Get
    End Property

    Private Function CanDisplayMediaInfoWindow() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Like DisplaySmartInfoWindow, this targets the first active station, and the remaining
    ''' event-args values are left as Nothing.
    ''' </summary>
    Private Sub DisplayMediaInfoWindow()
        If FirstActiveStation?.StationInfo IsNot Nothing Then
            DesktopAppShared.DisplayMediaInfoWindow(Me, New IViewTileSmartInfoSource.DisplayInfoItemEventArgs(FirstActiveStation.StationInfo.StationId, Nothing, Nothing, Nothing))
        End If
    End Sub

    Public ReadOnly Property DisplayManageMediaInfoCommand() As DelegateCommand
        Get
            Return _DisplayManageMediaInfoCommand
        End Get
    End Property

    Private Function CanDisplayManageMediaInfo() As Boolean
        Return True
    End Function
#End Region

#Region " Advert Management "
    Public ReadOnly Property DisplayAdvertManagementCommand() As DelegateCommand
        Get
            Return _DisplayAdvertManagementCommand
        End Get
    End Property

    Private Function CanDisplayAdvertManagement() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Opens a non-modal advert management window centred on this window. The station id is
    ''' resolved and clamped at 0 the same way as in DisplayMediaBrowser.
    ''' </summary>
    Private Sub DisplayAdvertManagement()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayAdvertManagement), dict, Nothing)

        Dim StationId As Integer = Max(If(Me.ActiveStation?.StationInfo?.StationId, My.Application.GetFirstActiveStationId), 0)
        Dim win As New AdvertManagementWindow(My.Application.MyriadDatabase, StationId)
        win.Owner = Me
        HelperWpf.CenterOverElement(win, Me)
        ' SetupViewTile runs after Owner is set and before Show, so the tile is configured before
        ' it first appears.
        My.Application.SetupViewTile(win, My.Application.MyriadDatabase, StationId)
        win.Show()
    End Sub

#End Region


#Region " Stations Reports "


    Public ReadOnly Property DisplayPlayLogsReportCommand() As DelegateCommand
        Get
            Return _DisplayPlayLogsReportCommand
        End Get
    End Property

    ''' <summary>
    ''' Opens a non-modal play-logs report. The search is preset to the active station's id, or 0
    ''' when no station is active.
    ''' </summary>
    Private Sub DisplayPlayLogsReport()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayPlayLogsReport), dict, Nothing)

        Dim win As New PlayLogsReportWindow(MyriadDatabase)
        win.Owner = Me
        HelperWpf.CenterOverElement(win, Me)

        If ActiveStation?.StationInfo IsNot Nothing Then
            win.ViewModel.SearchParams.StationId = ActiveStation.StationInfo.StationId
        Else
            win.ViewModel.SearchParams.StationId = 0
        End If
        win.Show()
    End Sub

    Public ReadOnly Property DisplayLogAnalysisCommand() As DelegateCommand
        Get
            Return _DisplayLogAnalysisCommand
        End Get
    End Property

    ''' <summary>
    ''' Returns HasActiveStation. DisplayLogAnalysis reads ActiveStation.StationInfoViewModel
    ''' without a null check and depends on this guard.
    ''' </summary>
    Private Function CanDisplayLogAnalysis() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' EnterMethod2 and ExitMethod2 bracket the body for method tracing in DebugMode.Methods. The
    ''' window opens with Show, so ExitMethod2 runs as soon as it is displayed, not when it closes.
    ''' </summary>
    Private Sub DisplayLogAnalysis()
        EnterMethod2(DebugMode.Methods)
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayLogAnalysis), dict, Nothing)

        Dim win As New LogAnalysisWindow(MyriadDatabase, ActiveStation.StationInfoViewModel, CurrentUser)
        win.Owner = Me
        win.Show()
        ExitMethod2(DebugMode.Methods)
    End Sub

    Public ReadOnly Property DisplayMostPlayedItemsReportCommand() As DelegateCommand(Of MyriadItemTypes?)
        Get
            Return _DisplayMostPlayedItemsReportCommand
        End Get
    End Property

    ''' <summary>
    ''' A null item type falls back to Song before tracking, so the telemetry pair records Song and
    ''' itemType.Value is safe to read afterwards.
    ''' </summary>
    Private Sub DisplayMostPlayedItemsReport(itemType As MyriadItemTypes?)
        If itemType Is Nothing Then itemType = MyriadItemTypes.Song
        WindowWatcher.TrackEvent(NameOf(DisplayMostPlayedItemsReport), GetPropertiesFromPairsArray({"ItemType", If(itemType?.ToString, "")}), Nothing)
        ' The station id is resolved and clamped at 0 the same way as in DisplayMediaBrowser.
        Dim StationId As Integer = Max(If(Me.ActiveStation?.StationInfo?.StationId, My.Application.GetFirstActiveStationId), 0)
        ReportManagement.RunMostPlayedReport(Me, StationId, itemType.Value)
    End Sub

    Public ReadOnly Property ShowItemHistoriesCommand() As DelegateCommand
        Get
            Return _ShowItemHistoriesCommand
        End Get
    End Property

    Public ReadOnly Property DisplayGraphicalMediaStatisticsCommand() As DelegateCommand
        Get
            Return _DisplayGraphicalMediaStatisticsCommand
        End Get
    End Property

    ''' <summary>
    ''' Passes ActiveStation.StationInfoViewModel without a null check, so this handler expects an
    ''' active station to exist.
    ''' </summary>
    Private Sub DisplayGraphicalMediaStatistics()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayGraphicalMediaStatistics), dict, Nothing)
        ReportManagement.RunGraphicalMediaStatisticsReport(Me, ActiveStation.StationInfoViewModel)
    End Sub

    Public ReadOnly Property DisplayMediaFutureMovesCommand() As DelegateCommand
        Get
            Return _DisplayMediaFutureMovesCommand
        End Get
    End Property

    ''' <summary>
    ''' Enabled only when CanSetMediaItemScheduling is explicitly True. A Nothing anywhere in the
    ''' permission chain disables it.
    ''' </summary>
    Private Function CanDisplayMediaFutureMoves() As Boolean
        If CurrentUser?.MyriadPermissions?.General?.CanSetMediaItemScheduling = True Then Return True
        Return False
    End Function

    Private Sub DisplayMediaFutureMoves()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayMediaFutureMoves), dict, Nothing)
        ReportManagement.RunMediaFutureMovesReport(Me)
    End Sub

    Public ReadOnly Property DisplayMediaReportCommand() As DelegateCommand
        Get
            Return _DisplayMediaReportCommand
        End Get
    End Property

    Private Function CanExecuteDisplayMediaReport() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The WaitCursor is disposed when the Using block ends, right after the non-modal Show
    ''' returns. The busy cursor therefore covers only building and showing the window.
    ''' </summary>
    Private Sub DisplayMediaReport()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(DisplayMediaReport), dict, Nothing)

        Using New Common6.WaitCursor
            ' An active station supplies its id directly, without clamping. Otherwise
            ' GetFirstActiveAttributesStationId is used and clamped at 0. This is a different
            ' fallback from the other reports.
            Dim StationId As Integer = If(ActiveStation IsNot Nothing, ActiveStation.StationInfo.StationId, Max(My.Application.GetFirstActiveAttributesStationId, 0))
            Dim win As New MediaReportWindow(MyriadDatabase, StationId, CurrentUser)
            With win
                .Owner = Me
                HelperWpf.CenterOverElement(win, Me)
                My.Application.SetupViewTile(win.MediaLibraryControl, _MyriadDatabase, StationId)
                ' Date and hour restrictions are bypassed only when search parameters already
                ' exist after SetupViewTile. If they are absent, the flag is skipped rather than
                ' created.
                If win.MediaLibraryControl.ViewModel.SearchMediaParams IsNot Nothing Then
                    win.MediaLibraryControl.ViewModel.SearchMediaParams.BypassDateHourRestrictions = True
                End If
                ' The window uses the application's MediaReportWindowPreferences. The Unloaded
                ' handler saves that shared preferences object to file asynchronously each time
                ' the window unloads.
                win.MediaLibraryControl.TilePreferences = My.Application.MediaReportWindowPreferences
                AddHandler win.Unloaded, Sub(Sender As Object, e As EventArgs)
                                             My.Application.SaveMediaReportWindowPreferencesToFileAsync()
                                         End Sub

                .Show()
            End With
        End Using

    End Sub

#End Region


#Region " Log Reports "

    Public ReadOnly Property RunScheduledLogListenerRequestsReportCommand() As DelegateCommand
        Get
            Return _RunScheduledLogListenerRequestsReportCommand
        End Get
    End Property

    Private Function CanExecuteRunScheduledLogListenerRequestsReport() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' Passes ActiveStation.MyriadLog directly. The HasActiveStation CanExecute is the only guard
    ''' against a missing active station.
    ''' </summary>
    Private Sub ExecuteRunScheduledLogListenerRequestsReport()
        ReportManagement.RunScheduledLogListenerRequestsReport(Me, ActiveStation.MyriadLog)
    End Sub

    Public ReadOnly Property RunScheduleWarningsReportCommand() As DelegateCommand
        Get
            Return _RunScheduleWarningsReportCommand
        End Get
    End Property

    Private Function CanExecuteRunScheduleWarningsReport() As Boolean
        Return HasActiveStation
    End Function

    Private Sub ExecuteRunScheduleWarningsReport()
        ' If(ActiveStation?.MyriadLog, Nothing) passes Nothing when no station is active, so the
        ' report receives either a log or Nothing.
        ReportManagement.RunScheduleWarningsReport(Me, If(ActiveStation?.MyriadLog, Nothing))
    End Sub

    Public ReadOnly Property RunTopSongRuleFailsReportCommand() As DelegateCommand
        Get
            Return _RunTopSongRuleFailsReportCommand
        End Get
    End Property

    Private Function CanRunTopSongRuleFailsReport() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' Song and Link rule-fail reports share RunTopRuleFailsReport and differ only in the item type
    ''' they pass.
    ''' </summary>
    Private Sub RunTopSongRuleFailsReport()
        ReportManagement.RunTopRuleFailsReport(Me, MyriadItemTypes.Song, (If(ActiveStation?.MyriadLog, Nothing)))
    End Sub

    Public ReadOnly Property RunTopLinkRuleFailsReportCommand() As DelegateCommand
        Get
            Return _RunTopLinkRuleFailsReportCommand
        End Get
    End Property

    Private Function CanRunTopLinkRuleFailsReport() As Boolean
        Return HasActiveStation
    End Function

    Private Sub RunTopLinkRuleFailsReport()
        ReportManagement.RunTopRuleFailsReport(Me, MyriadItemTypes.Link, (If(ActiveStation?.MyriadLog, Nothing)))
    End Sub

    Public ReadOnly Property RunClockAssignmentReportCommand() As DelegateCommand
        Get
            Return _RunClockAssignmentReportCommand
        End Get
    End Property

    Private Function CanRunClockAssignmentReport() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' Starts an async clock assignment report without awaiting it, so any failure is not seen by
    ''' this handler.
    ''' </summary>
    Private Sub RunClockAssignmentReport()
        ReportManagement.RunClockAssignmentReportAsync(Me, ActiveStation.StationInfo.StationId)
    End Sub

    Public ReadOnly Property RunDuplicateMediaReportCommand() As DelegateCommand
        Get
            Return _RunDuplicateMediaReportCommand
        End Get
    End Property

    ''' <summary>
    ''' No station or log is passed, so the duplicate media report does not depend on the active
    ''' station.
    ''' </summary>
    Private Sub ExecuteRunDuplicateMediaReport()
        ReportManagement.RunDuplicateMediaReport(Me)
    End Sub

    Public ReadOnly Property RunScheduleSummaryReportCommand() As DelegateCommand
        Get
            Return _RunScheduleSummaryReportCommand
        End Get
    End Property

    ''' <summary>
    ''' Passes Nothing when no station is active, the same pattern as the warnings and discrepancies
    ''' reports.
    ''' </summary>
    Private Sub ExecuteRunScheduleSummaryReport()
        ReportManagement.RunScheduleSummaryReport(Me, If(ActiveStation?.MyriadLog, Nothing))
    End Sub

    Public ReadOnly Property RunScheduleDiscrepanciesReportCommand() As DelegateCommand
        Get
            Return _RunScheduleDiscrepanciesReportCommand
        End Get
    End Property

    Private Function CanExecuteRunScheduleDiscrepanciesReport() As Boolean
        Return HasActiveStation
    End Function

    Private Sub ExecuteRunScheduleDiscrepanciesReport()
        ReportManagement.RunScheduleDiscrepanciesReport(Me, If(ActiveStation?.MyriadLog, Nothing))
    End Sub

    Public ReadOnly Property RunAiVoiceLinkCreationReportCommand() As DelegateCommand
        Get
            Return _RunAiVoiceLinkCreationReportCommand
        End Get
    End Property

    Private Function CanExecuteAiVoiceLinkCreationReport() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' Reads the station id from the active log rather than from StationInfo, so ActiveStation and
    ''' its MyriadLog must both exist.
    ''' </summary>
    Private Sub ExecuteAiVoiceLinkCreationReport()
        ReportManagement.RunAiVoiceLinkCreationReport(Me, ActiveStation.MyriadLog.StationId)
    End Sub

    Public ReadOnly Property RunScheduledHourInfoReportCommand() As DelegateCommand
        Get
            Return _RunScheduledHourInfoReportCommand
        End Get
    End Property

    Private Function CanExecuteRunScheduledHourInfoReport() As Boolean
        Return HasActiveStation
    End Function

    ''' <summary>
    ''' Builds a three-week window around the current week and runs the hour-info report for it.
    ''' </summary>
    Private Sub RunScheduledHourInfoReport()
        Dim ct = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
        Dim dict As New Dictionary(Of String, String) From {{"callerType", ct.ToString}}
        _WindowWatcher.TrackEvent(NameOf(RunScheduledHourInfoReport), dict, Nothing)
        Dim StartDate As DateTime
        Dim EndDate As DateTime
        'Get start of Position's week and then subtract 7 days to get 2 weeks for start date. Add three weeks minus one minute and thus set the end of the day.
        EndDate = DateTime.Now
        ' With StartOfWeek giving week start W at midnight, StartDate is W minus 7 days. EndDate
        ' then becomes StartDate plus 21 days minus one minute, which is W plus 14 days minus one
        ' minute (23:59). For example, W = day 10 gives day 3 00:00 to day 23 23:59, covering the
        ' previous, current and next weeks.
        EndDate = StartOfWeek(EndDate.Date)
        StartDate = EndDate.AddDays(-7)
        EndDate = StartDate.Date
        EndDate = EndDate.AddDays(21)
        EndDate = EndDate.AddMinutes(-1)

        ReportManagement.ExecuteRunScheduledHourInfoReport(Me, If(ActiveStation?.MyriadLog, Nothing), StartDate, EndDate)
    End Sub

#End Region


    ''' <summary>
    ''' Switches the tab under the pointer while something is dragged over it. When there is no user
    ''' preference, tab switching is on by default.
    ''' </summary>
    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If
        If dropInfo.VisualTarget Is Nothing Then  'When dragging a ViewTile and a dialog is triggered then the dropInfo is not reset
            dropInfo.NotHandled = True
            Return
        End If
        ' DragOver looks up the visual tree from the target to find the enclosing RadTabItem. An
        ' unselected tab is selected at once. If that tab is already selected, the event is marked
        ' NotHandled so other drop handlers can process it. Targets outside a tab are left
        ' untouched.
        If CurrentUser?.Preferences Is Nothing OrElse CurrentUser.Preferences.Layout.SelectTabOnDragOver = True Then
            Dim RadTabItem As RadTabItem = Xceed.Wpf.Toolkit.Core.Utilities.VisualTreeHelperEx.FindAncestorByType(Of RadTabItem)(dropInfo.VisualTarget)
            If RadTabItem IsNot Nothing Then 'Only target TabItems
                If RadTabItem.IsSelected = False Then
                    RadTabItem.IsSelected = True
                Else
                    dropInfo.NotHandled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only rejects a drop that has no info or no data. Any other drop is accepted with no action
    ''' taken here.
    ''' </summary>
    Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If
    End Sub

End Class
