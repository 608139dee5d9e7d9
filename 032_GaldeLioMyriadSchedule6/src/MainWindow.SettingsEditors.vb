' Holds the main window's handlers for editing settings. It opens the split-groups editor, the
' station settings and attributes dialogs, and the schedule settings dialog. It also loads the
' station list with each station's enabler code. LoadDatabaseInfoAsync fills AvailableStations and
' HasScheduleProFeatures, and keeps _IsLoadingDatabaseInfo true while it runs. The schedule
' settings handler pushes the chosen debug configuration to every library and copies the directory
' and update settings into the application's ScheduleSettings.
Imports System.ComponentModel
Imports System.Windows
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Splits
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Partial Class MainWindow
    Inherits Window
    Implements INotifyPropertyChanged, IDropTarget, IMainWindow

    ''' <summary>
    ''' Only one split-groups editor is kept open: if one already exists it is brought forward and
    ''' the handler returns without creating another.
    ''' </summary>
    Private Async Sub SplitGroupsMenu_Click(sender As Object, e As RoutedEventArgs) Handles SplitGroupsMenu.Click
        For Each w As Window In (From c In Application.Current.Windows
                                  Where TypeOf (c) Is EditSplitGroupsWindow
                                  Select DirectCast(c, EditSplitGroupsWindow))
            ' Failures to focus or activate are ignored, and the Return still runs, so a second
            ' editor is never opened.
            Try
                w.Focus()
                w.Activate()
            Catch ex As Exception
            End Try
            Return
        Next

        Using busyCursor As New WaitCursor
            Dim wnd As New EditSplitGroupsWindow(MyriadDatabase)
            wnd.Owner = Me
            ' The details are awaited before Show, so the window appears already filled while the
            ' wait cursor is still showing.
            Await wnd.LoadDetailsAsync
            wnd.Show()
        End Using
    End Sub

    Private Async Sub ExecuteEditStationStationSettingsAsync(activeStation As ActiveStationInfo)
        If activeStation Is Nothing Then Return
        ' The dialog reports whether anything changed, and commands re-evaluate CanExecute only in
        ' that case.
        Dim madeChanges As Boolean = Await DbCoreUIShared.DisplayStationSettingsAsync(Me, Me._MyriadDatabase, activeStation.StationInfo.StationId)
        If madeChanges Then
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        End If
    End Sub

    Private Async Sub ExecuteEditDatabaseAttributesAsync(activeStation As ActiveStationInfo)
        ' With no active station the id stays 0, and that 0 goes to both the attributes dialog and
        ' the item-count reread.
        Dim stationId As Integer = 0
        If activeStation IsNot Nothing Then stationId = activeStation.StationInfo.StationId
        Dim MyApplication = My.Application
        Dim madeChanges As Boolean = Await DbCoreUIShared.DisplayStationAttributesAsync(Me, MyApplication.MyriadDatabase, stationId)
        If madeChanges Then
            ' The directory event is logged only when a directory database is present, and the
            ' call is not awaited.
            If My.Application.DirectoryDatabase IsNot Nothing Then My.Application.AddEventToDirectoryAsync(New EventItem(2001, 52))
            MyApplication.MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(stationId, False)
        End If
    End Sub

    Private Async Sub LoadDatabaseInfoAsync()
        ' The flag stays set for the whole load and is cleared in Finally, even when an exception
        ' is swallowed.
        _IsLoadingDatabaseInfo = True
        Try
            Dim stations As List(Of StationInfo) = Await _MyriadDatabase.ReadStationInfosAsync(Nothing, Nothing, False)
            If stations IsNot Nothing Then 'Store all the stations
                ' Stations with a negative id are left out of AvailableStations.
                Me.AvailableStations = (From s In stations
                                        Where s.StationId >= 0
                                        Select Me.ConvertStationInfoToViewModel(s)).ToList()
                Dim containsSchedulePro As Boolean = False
                ' Enabler codes are read one station at a time. HasScheduleProFeatures becomes
                ' true if any station's code has SchedulePlus.
                For Each station As StationInfoViewModel In Me.AvailableStations
                    'Sort out the enabler code
                    Dim enablerCode As Stations.StationEnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(station.Model.StationId, False, False, True)
                    station.EnablerCodeInfo = enablerCode
                    If station.EnablerCodeInfo IsNot Nothing AndAlso station.EnablerCodeInfo.SchedulePlus Then
                        containsSchedulePro = True
                    End If
                    ' The active station holds its own view model, so the matching station's
                    ' enabler code is copied onto it by id.
                    If Me.ActiveStation IsNot Nothing Then
                        If Me.ActiveStation.StationInfoViewModel.Model.StationId = station.Model.StationId Then
                            Me.ActiveStation.StationInfoViewModel.EnablerCodeInfo = station.EnablerCodeInfo
                        End If
                    End If
                Next
                Me.HasScheduleProFeatures = containsSchedulePro
                ' Runs only after a non-null station list has been processed; a Nothing result
                ' leaves the stations and the flag unchanged.
                Await InitialiseResearchEngineAsync()
            End If
        Catch ex As Exception
            'Don't do anything here because we want the program to continue
        Finally
            _IsLoadingDatabaseInfo = False
        End Try
    End Sub

    Private Async Sub ExecuteEditPlayoutSettings()
        Dim wnd As New GaldeLio.MyriadSchedule6.ScheduleSettingsWindow(My.Application.ScheduleSettings.ProfileName, ScheduleSettingsWindow.DisplaySettingsFlags.Normal)
        wnd.Owner = Me
        ' Settings are applied only when the dialog returns True; cancelling changes nothing.
        If wnd.ShowDialog = True Then
            If My.Application.DirectoryDatabase IsNot Nothing Then My.Application.AddEventToDirectoryAsync(New EventItem(2001, 1))
            ' ForceDebugMode follows the new debug mode, and the same shared config is then passed
            ' to each library so they all log alike.
            ___BRDebug.DebugMode = wnd.DebugMode
            ___BRDebug.SharedConfig.ForceDebugMode = ___BRDebug.DebugMode
            ___BRDebug.SharedConfig.AsynchronousWriteMode = wnd.DebugAsynchronousWriteMode
            ___BRDebug.Append("Updating library debug modes")
            CommonShared.SetDebugMode(___BRDebug.SharedConfig)
            CommonUIShared.SetDebugMode(___BRDebug.SharedConfig)
            DirectoryUIMethods.SetDebugMode(___BRDebug.SharedConfig)
            MediaEngCoreUIShared.SetDebugMode(___BRDebug.SharedConfig)
            DbCoreUIShared.SetDebugMode(___BRDebug.SharedConfig)
            PlayoutCoreUIShared.SetDebugMode(___BRDebug.SharedConfig)
            AudioMonitorShared.SetDebugMode(___BRDebug.SharedConfig)
            PublisherCoreShared.SetDebugMode(___BRDebug.SharedConfig)

            MessageBox.Show(My.Resources.PlayoutStringResources.MayNeedToRestartMyriadText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            If My.Application IsNot Nothing Then
                ' Only three directory fields are copied, while the update settings object is
                ' replaced as a whole.
                With My.Application.ScheduleSettings
                    'Directory Settings
                    With .Directory
                        .RememberLastLoginName = wnd.ScheduleSettings.Directory.RememberLastLoginName
                        .AllowCustomisation = wnd.ScheduleSettings.Directory.AllowCustomisation
                        .AttemptAutoLoginOnStartup = wnd.ScheduleSettings.Directory.AttemptAutoLoginOnStartup
                    End With

                    'Updates Settings
                    .Updates.Settings = wnd.ScheduleSettings.Updates.Settings

                    With .Updates.Settings
                        ' The menu item and its separator are shown only while updates are
                        ' enabled.
                        Me.CheckForUpdatesMenuSeparator.Visibility = If(.IsEnabled, Visibility.Visible, Visibility.Collapsed)
                        Me.CheckForUpdatesMenuItem.Visibility = If(.IsEnabled, Visibility.Visible, Visibility.Collapsed)
                    End With
                    ' The settings are marked as configured before the update handler is set up
                    ' again with them.
                    .Updates.IsSettingsConfigured = True

                    Await My.Application.SetupUpdateHandlerAsync()
                End With
            End If
        End If
    End Sub

End Class
