' Ends a user session and builds the shared media engine for the application. LogoutAsync hides
' the main menus and lets open editor windows cancel the logout. It then closes a fixed set of
' tool windows, saves the account's layout and window preferences, and clears CurrentUser before
' passing the change on through ProcessCurrentUserChangeAsync and the directory database.
' CreateSharedMediaEngineAsync loads a profile, starts the SmoothStream library, and creates
' preview players and recorders. Each failed step returns False, and the engine is stored on
' Me.MediaEngine only after every step passes. WritePlayLogsToDatabaseAsync copies an engine's
' play logs into the database, adding the location and login name.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Utils
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Licensing6
Imports GaldeLio.Publishing6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports NetSparkle
Imports GaldeLio.Directory6.UI
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadDatabaseCore6.UI.MediaImportWizard
Imports GaldeLio.MyriadDatabaseCore6.UI.PromoOnly
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI

Partial Public Class Application
    Inherits System.Windows.Application
    Implements System.ComponentModel.INotifyPropertyChanged, IAppCallback

    ''' <summary>
    ''' Returns True when logout finished or nobody was logged in. Returns False when the user
    ''' cancels from an editor window; the menus are then restored and the user stays logged in.
    ''' </summary>
    Friend Async Function LogoutAsync(reason As LogoutReasonEnum, promptForLogin As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.D5, "", "LogoutAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1423)
        ' The event is tracked before the user check, so it is also recorded when there is no
        ' user.
        My.MyWpfExtension.Application.AppMetrics.TrackEvent("Logout", Metrics.GetPropertiesFromPairsArray(New String() {"reason", reason.ToString}), Nothing)
        If My.MyWpfExtension.Application.CurrentUser Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.D5, "No user logged in", "LogoutAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1428)
            Return True
        Else

            'always hide the main menus
            My.MyWpfExtension.Application.AllMainWindows.ToList.ForEach(Sub(mainWindow) mainWindow.HideMainMenuHousing(True))

            'hide the SmoothEditWindow even if it's been "pinned"
            If reason = LogoutReasonEnum.MainMenuLogout Then
                ' Only a main-menu logout lets these windows veto. For other reasons they get no
                ' prompt and are closed by the loop below, since both types are in its close list.
                For Each openWindow As Window In My.MyWpfExtension.Application.Windows
                    If TypeOf openWindow Is SmoothEditWindow Then
                        Dim editorWindow As SmoothEditWindow = openWindow
                        ' A True result means the user cancelled. The menus hidden above must be
                        ' restored before returning, or they would stay hidden.
                        If Await editorWindow.CancelHideAsync Then
                            ___BRDebug.ExitMethod2(DebugMode.D5, "User cancelled via Media Editor", "LogoutAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1447)
                            My.MyWpfExtension.Application.AllMainWindows.ToList.ForEach(Sub(mainWindow) mainWindow.RestoreMainMenuHousing(True))
                            Return False
                        Else
                            Await editorWindow.CloseMeAsync(False)
                        End If

                    ElseIf TypeOf openWindow Is ClockAssignmentSetWindow Then
                        Dim assignmentWindow As ClockAssignmentSetWindow = openWindow
                        If Await assignmentWindow.PromptCancelCloseAsync Then
                            ___BRDebug.ExitMethod2(DebugMode.D5, "User cancelled via ClockAssignmentSetWindow", "LogoutAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1457)
                            My.MyWpfExtension.Application.AllMainWindows.ToList.ForEach(Sub(mainWindow) mainWindow.RestoreMainMenuHousing(True))
                            Return False
                        Else
                            Try
                                'discard any changes
                                assignmentWindow.AssignmentViewModel.ClockAssignmentSet.IsEdited = False
                                assignmentWindow.Close()
                            Catch ex As Exception
                                'ignore it
                            End Try
                        End If
                    End If
                Next
            End If

            For Each openWindow As Window In My.MyWpfExtension.Application.Windows
                ' Select Case True picks the first matching type. The empty Case bodies mean every
                ' listed window type goes on to the Close below, and Case Else skips any other
                ' window.
                Select Case True
                    Case TypeOf openWindow Is SegueEditorWindow
                    Case TypeOf openWindow Is MediaReportWindow
                    Case TypeOf openWindow Is MediaGridWindow
                    Case TypeOf openWindow Is LogWindow
                    Case TypeOf openWindow Is GaldeLio.MyriadDatabaseCore6.UI.Reports.PlayLogsReportWindow
                    Case TypeOf openWindow Is GaldeLio.MyriadDatabaseCore6.UI.SimpleHtmlWindow

                    Case TypeOf openWindow Is ClockAssignmentSetWindow
                    Case TypeOf openWindow Is EditClockWindow
                    Case TypeOf openWindow Is ReportWindow
                    Case TypeOf openWindow Is MediaImportWizardWindow
                    Case TypeOf openWindow Is UpdateMediaInfoWizardWindow
                    Case TypeOf openWindow Is SearchPromoOnlyWindow

                    Case TypeOf openWindow Is SmoothEditWindow
                    Case Else
                        Continue For
                End Select
                'Close them
                Try
                    ' Errors are swallowed so that one failing window does not stop the rest
                    ' closing or abort the logout.
                    openWindow.Close()
                Catch ex As Exception
                    'ignore this
                End Try
            Next

            ' Read before CurrentUser is cleared further down, because the preference saving below
            ' needs the account's object.
            Dim accountPreferences As Preferences = My.MyWpfExtension.Application.CurrentUser.Preferences
            'save the Account's current preference
            If My.MyWpfExtension.Application.MainPlayoutWindow?.LayoutManager?.ActiveLayout IsNot Nothing Then My.MyWpfExtension.Application.LayoutManager.WriteUserTilePreferences()

            ' Window preferences are collected under fixed keys. Any that are Nothing are left
            ' out, so a window that was never opened adds no entry to the file.
            Dim tilePreferences As New TilePreferencesDictionary
            'Add the other preferences to tilePreferences
            If MediaReportWindowPreferences IsNot Nothing Then
                tilePreferences.Add("MediaReportWindow.MediaLibraryView", MediaReportWindowPreferences)
            End If
            If ReplicateMediaWindowLibraryPreferences IsNot Nothing Then
                tilePreferences.Add("ReplicateMediaWindow.MediaLibraryView", ReplicateMediaWindowLibraryPreferences)
            End If
            If LogWindowPreferences IsNot Nothing Then
                tilePreferences.Add("LogWindow", LogWindowPreferences)
            End If
            If MediaGridWindowPreferences IsNot Nothing Then
                tilePreferences.Add("MediaGridWindow.MediaGridView", MediaGridWindowPreferences)
            End If

            ' The collected preferences go to a separate file in the account's base directory,
            ' kept apart from the main preferences saved next.
            DesktopAppShared.WriteUserTilePreferences(IO.Path.Combine(accountPreferences.BaseDirectory, "OtherPreferences6x.xml"), tilePreferences, False)
            'save the current preferences
            accountPreferences.SavePreferences(False)
            accountPreferences.SendPreferenceMetrics()
            accountPreferences = Nothing

            ' The user is cleared before ProcessCurrentUserChangeAsync runs, so anything it
            ' notifies already sees no logged-in user.
            My.MyWpfExtension.Application.CurrentUser = Nothing

            Await ProcessCurrentUserChangeAsync(LoginReasonEnum.PostLogout)

            ' The local session is already gone by this point, so a failed directory logout is
            ' ignored rather than undoing the logout.
            If My.MyWpfExtension.Application?.DirectoryDatabase IsNot Nothing Then
                Try
                    Await My.MyWpfExtension.Application.DirectoryDatabase.LogoutAsync
                Catch ex As Exception
                    'Ignore this
                End Try
            End If

            'Tell all my windows to unhide their MainMenuHousing controls
            My.MyWpfExtension.Application.AllMainWindows.ToList.ForEach(Sub(mainWindow) mainWindow.RestoreMainMenuHousing(True))

            ' With no user logged in, the theme is reset to Dark and application message boxes are
            ' suppressed.
            GaldeLio.Common6.UI.TelerikMethods.SetTheme(TelerikMethods.ThemeEnum.Dark, My.MyWpfExtension.Application.Resources.MergedDictionaries)
            UpdateTheme()
            My.MyWpfExtension.Application.SuppressApplicationMessageBoxes = True

            If promptForLogin Then
                ' The call is not awaited, so LogoutAsync returns True first and LoginAsync runs
                ' later from the UI dispatcher queue.
                Application.Current.Dispatcher.InvokeAsync(AddressOf LoginAsync)
            End If

            ___BRDebug.ExitMethod2(DebugMode.D5, "", "LogoutAsync", "D:\Developer\Repos\MyriadPlayout6\Shared\MyriadShared6\MyriadShared-ApplicationShared.vb", 1600)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Because this is an Async Sub, callers cannot await it or see its errors. It exits quietly
    ''' when there is no database, no engine, or no logs to write.
    ''' </summary>
    Friend Shared Async Sub WritePlayLogsToDatabaseAsync(engine As MediaEngine)
        If My.MyWpfExtension.Application?.MyriadDatabase Is Nothing Then Exit Sub
        If engine Is Nothing Then Exit Sub
        Dim playLogs As List(Of PlayHistory.PlayLogItem) = engine.GetPlayLogs(True)
        If playLogs Is Nothing OrElse playLogs.Count = 0 Then Exit Sub

        For Each playLog As PlayHistory.PlayLogItem In playLogs
            ' Only items with a positive played duration are stored; an item with a PlayedDuration
            ' of zero is skipped.
            If playLog.PlayedDuration > TimeSpan.Zero Then
                ' The location is stamped only when shared settings are loaded; otherwise the
                ' item's existing value is kept.
                If My.MyWpfExtension.Application.SharedSettings IsNot Nothing Then playLog.PlayedLocationId = My.MyWpfExtension.Application.SharedSettings.LocationId
                ' Appending an empty string turns a missing user or login name into "" instead of
                ' Nothing.
                playLog.MyriadLoginName = My.MyWpfExtension.Application?.CurrentUser?.LoginName & ""
                Try
                    ' Each item is written on its own, and a failure is ignored so the remaining
                    ' items are still attempted.
                    Await My.MyWpfExtension.Application?.MyriadDatabase?.PlayLog?.AddPlayLogAsync(playLog, My.MyWpfExtension.Application.CmdLineSilent)
                Catch ex As Exception
                    'Ignore this
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when every setup step succeeds. On any failure Me.MediaEngine is left
    ''' unchanged.
    ''' </summary>
    Friend Async Function CreateSharedMediaEngineAsync(profileName As String) As Task(Of Boolean)

        ___BRDebug.EnterMethod2(DebugMode.D5, "", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 285)
        ' In Visual Basic, Nothing compares equal to "", so both a missing and an empty profile
        ' name are rejected here.
        If profileName = "" Then
            ___BRDebug.ReportError(MediaResources.LoadingTheMediaEngineBecauseNoProfileWasSuppliedErrorText, Nothing, SuppressApplicationMessageBoxes)
            ___BRDebug.ExitMethod2(DebugMode.D5, "no profileName", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 289)
            Return False
        End If

        ' The resolver delegate is attached at construction, so the engine resolves media
        ' locations through this application.
        Dim newEngine As MediaEngine = New MediaEngine With {.ResolveMediaLocationAsync = AddressOf ResolveMediaLocationAsync}
        Dim engine = newEngine

        If Not engine.LoadProfile(MediaEngineSettings.LoadProfileAppTypeEnum.LicensedStation, profileName, "", 1, 1, SuppressApplicationMessageBoxes) Then
            ___BRDebug.ExitMethod2(DebugMode.D5, "mediaEngine failed to load Profile", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 295)
            Return False
        End If

        engine.ApplicationGuid = _ScheduleSettings.Guid

        engine.StationId = -1
        Try
            ' Needs the loaded profile, because the SmoothStream debug mode comes from
            ' engine.Settings. For that reason this step must follow LoadProfile.
            SmoothStreamMethods.InitialiseSmxLibrary(engine.Settings.SmoothStream.SSDebugMode)
        Catch ex As Exception
            ___BRDebug.ReportError(MediaEngineResources.InitialiseSmxLibraryFailedErrorText, ex, CmdLineSilent)
            ___BRDebug.ExitMethod2(DebugMode.D5, "Failed", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 310)
            Return False
        End Try

        Dim createResult As BooleanResult = Await engine.CreatePlayersAsync(MediaEngine.PlayerTypeEnum.ForSmoothStreamPreview, SuppressApplicationMessageBoxes)

        ' If createResult is Nothing, the comparison yields Nothing, which If treats as false. So
        ' only an explicit False result stops setup here.
        If createResult?.Result = False Then
            ___BRDebug.ExitMethod2(DebugMode.D5, "mediaEngine failed to create it's players", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 317)
            Return False
        End If

        If engine.CreateRecorders(SuppressApplicationMessageBoxes) = False Then
            ___BRDebug.ExitMethod2(DebugMode.D5, "mediaEngine failed to create it's recorders", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 323)
            Return False
        End If

        ' Handlers are attached only once the engine is fully built, so a failed engine never
        ' raises events into the application.
        AddHandler engine.NewPlayLogsAvailableEvent, AddressOf NewPlayLogsAvailableEvent
        AddHandler engine.ActionEvent, AddressOf HandleMediaEngineActionEvent

        ' Assigned as the final step, so the rest of the application never sees an engine whose
        ' setup is partial.
        Me.MediaEngine = newEngine
        ___BRDebug.ExitMethod2(DebugMode.D5, "", "CreateSharedMediaEngineAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadSchedule6\Application.xaml.vb", 335)
        Return True
    End Function

End Class
