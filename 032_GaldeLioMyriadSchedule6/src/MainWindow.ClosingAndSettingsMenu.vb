' Handles the main window's shutdown and its database settings menu. Closing refuses to close
' while tasks are active and asks for confirmation. If any media recorder is not stopped, it asks
' again, then pauses each audio recorder and asks whether to save or abandon it. Once confirmed,
' it sets ExitInProgress and logs out, and that flag makes any later Closing event return at once
' without prompts. Closed then tears down the active layout's tile views and shuts the application
' down, while the settings menu reopens database settings and either reloads or closes the active
' station.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Research
Imports GaldeLio.MyriadDatabaseCore6.UI.Library
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Licensing6
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadSchedule6.Layouts
Imports Telerik.Windows.Controls.Diagrams
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadMediaEngineCore6.MediaRecorderAudio
Imports GaldeLio.MyriadDatabaseCore6.UI.Attributes
Imports System.ComponentModel
Imports Telerik.Windows.Data
Imports GaldeLio.Common6.Localisation
Imports GaldeLio.Licensing6.UI
Partial Class MainWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Resolves the view model through the database by StationId alone, so s must not be Nothing.
    ''' </summary>
    Private Function GetStationInfoViewModel(s As StationInfo) As StationInfoViewModel
        Return _MyriadDatabase.GetStationInfoViewModel(s.StationId)
    End Function


#Region "Form hooks"

    Friend Async Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Returns without setting e.Cancel, so a Closing raised after shutdown has begun goes
        ' ahead with no prompts.
        If My.Application.ExitInProgress = True Then Return


        ' These telemetry properties are filled in as checks run, and the same dictionaries go
        ' with whichever TrackEvent ends the handler.
        Dim dic As New Dictionary(Of String, String)
        Dim dicDouble As New Dictionary(Of String, Double)

        ' Any pending action blocks closing outright; the user gets a warning but no option to
        ' continue.
        If ActiveTasks.CurrentActions.Any Then
            HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.WaitForTaskCompletionWarningText,
                                  ___BRGeneral.GetApplicationTitle,
                                             MessageBoxButton.OK, MessageBoxImage.Warning)
            e.Cancel = True
            Exit Sub
        End If

        ' No is the default button, so pressing Enter keeps the window open.
        If HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.CloseMyriadSchedulePromptText,
                                  ___BRGeneral.GetApplicationTitle,
                                  MessageBoxButton.YesNo, MessageBoxImage.Question,
                                  MessageBoxResult.No) = MessageBoxResult.No Then
            WindowWatcher.TrackEvent("windowClosingCancelled", dic, dicDouble)
            e.Cancel = True
            Exit Sub
        End If

        If My.Application.MediaEngine IsNot Nothing Then
            ' Counts every recorder not in CPStopped, paused ones included; for example, one
            ' recording and one paused device give 2.
            Dim lst = (From x In My.Application.MediaEngine.MediaRecorders.Devices Where x.Value.GetStatus <> MediaDeviceStatusEnum.CPStopped).ToList
            Dim rc As Integer = lst.Count
            dicDouble.Add("recordingMediaItemsCount", lst.Count)
            If rc > 0 Then
                dic.Add("warningReasonRecording", "atLeastOneRecordingItem")
                If HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.CurrentlyRecordingSureYouWantToCloseMyriadPromptText, Environment.NewLine),
                                          ___BRGeneral.GetApplicationTitle,
                                          MessageBoxButton.YesNo, MessageBoxImage.Question,
                                          MessageBoxResult.No) = MessageBoxResult.No Then
                    WindowWatcher.TrackEvent("windowClosingCancelled", dic, dicDouble)
                    e.Cancel = True
                    Exit Sub
                End If
                ' Only MediaRecorderAudio devices are paused and resolved here; other device types
                ' in the list are left as they are.
                For Each kvp In lst
                    If TypeOf kvp.Value Is MediaRecorderAudio Then
                        Dim mrdr As MediaRecorderAudio = CType(kvp.Value, MediaRecorderAudio)
                        ' The recorder is paused before the prompt, so the length shown comes from
                        ' a paused recorder; one that is already paused is not paused again.
                        If mrdr.Status <> MediaDeviceStatusEnum.RecorderPaused Then
                            mrdr.PauseRecording(RecorderEventArgs.ActionSourceEnum.User)
                        End If
                        ' Unlike the earlier prompts, Yes is the default here, so Enter saves the
                        ' recording.
                        If (HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.SaveNewRecordingValuePromptText, TrimmedTime(mrdr.RecordedTimeActual, GaldeLio.Common6.TrimTimeParts.LMinsSecs)),
                        ___BRGeneral.GetApplicationTitle,
                        MessageBoxButton.YesNo, MessageBoxImage.Question,
                        MessageBoxResult.Yes)) = MessageBoxResult.No Then
                            mrdr.AbandonRecording(RecorderEventArgs.ActionSourceEnum.User)
                        Else
                            mrdr.CloseAndSaveRecording(RecorderEventArgs.ActionSourceEnum.User)
                        End If

                        mrdr = Nothing
                    End If
                Next
            End If
            FirstMediaPlayerViewModel = Nothing
        End If
        ' The grid is hidden and the flag set before the Await, because e.Cancel stays False and
        ' the handler yields there, letting the close proceed while logout runs.
        MainGrid.Visibility = Visibility.Hidden
        My.Application.ExitInProgress = True


        Await My.Application.LogoutAsync(Application.LogoutReasonEnum.Shutdown, False)
        WindowWatcher.TrackEvent("windowClosing", dic, dicDouble)
    End Sub

    Private Async Sub Me_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        If LayoutManager.ActiveLayout?.AllTiles IsNot Nothing Then
            ' Iterates a snapshot of the tiles, so teardown works from a fixed list rather than
            ' the live AllTiles collection.
            Dim lst As List(Of Tile) = LayoutManager.ActiveLayout.AllTiles.ToList
            lst.ForEach(Sub(v As Tile)
                            If v.View IsNot Nothing Then My.Application.TeardownViewTile(v.View)
                        End Sub)
        End If

        ' Application services are shut down first, and only then is the WPF application ended.
        Await My.Application.ShutdownApplicationAsync()
        Application.Current.Shutdown()
    End Sub

#End Region


    Private Async Sub DatabaseSettingsMenu_Click(sender As Object, e As RoutedEventArgs) Handles DatabaseSettingsMenu.Click
        Dim dbMyriad As MyriadDatabase = My.Application.MyriadDatabase
        ' Records the per-station attribute setting before the dialog, so a change can be detected
        ' afterwards; a change only triggers a restart notice.
        Dim m = dbMyriad.DatabaseSettings.Media.EnablePerStationAttributes
        ' Split-related options are allowed only when the licence permits at least one split, and
        ' the block runs only when the dialog's task yields True.
        If Await UI.DbCoreUIShared.DisplayDatabaseSettingsAsync(_MyriadDatabase, My.Application.DirectoryDatabase, My.Application.CurrentUser, True, My.Application.AllowedFeatures.MaximumNumberSplits > 0) Then
            If m <> dbMyriad.DatabaseSettings.Media.EnablePerStationAttributes Then
                MessageBox.Show(My.Resources.DatabaseResources.ChangeToCategorisationRestartPlayoutText,
                            ___BRGeneral.GetApplicationTitle,
                            MessageBoxButton.OK, MessageBoxImage.Information)
            End If
            ' If the settings removed the active station, it is closed with StationNotFound;
            ' otherwise its data is reloaded.
            If ActiveStation?.StationInfo IsNot Nothing AndAlso My.Application.MyriadDatabase.GetStationInfo(ActiveStation.StationInfo.StationId) Is Nothing Then
                Await My.Application.CloseStationAsync(ActiveStation, Application.CloseStationReasonEnum.StationNotFound, False)
            Else
                ' Called without Await, so LoadStationSettings runs without waiting for it.
                LoadDatabaseInfoAsync()
                LoadStationSettings(ActiveStation)
            End If

            ' Settings may change what commands can do, so every command's enabled state is
            ' re-evaluated.
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        End If
        dbMyriad = Nothing
    End Sub


End Class
