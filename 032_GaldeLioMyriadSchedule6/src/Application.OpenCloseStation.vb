' Opens and closes playout stations for the application. OpenStationAsync validates the station
' and requires a station enabler code unless the licence is an evaluation one. It then refreshes
' the station's settings, builds and registers an ActiveStationInfo, refreshes every main window's
' station list and points open tiles at the new station and its Qae. CloseStationAsync works in
' reverse: it closes related windows, stops the Qae, terminates a station-specific media engine,
' closes connections, removes the station and detaches tiles from it. Both methods update the
' licence manager's app data, and they switch SuppressApplicationMessageBoxes in opposite
' directions.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Utilities
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI.ProtectedFeatures
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DirectoryLibraries.Exporting
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.Utilities
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.DirectoryLibraries
Imports System.IO.IsolatedStorage
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports GaldeLio.MyriadPlayoutCore6.EmbeddedDisplay
Imports System.Windows.Threading
Imports GaldeLio.Common6.UI.Windows
Imports GaldeLio.MyriadDatabaseCore6.UI.ReportViewer
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Licensing6.Api6
Imports Telerik.Windows.Controls
Imports Group = GaldeLio.MyriadDatabaseCore6.Group
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.CloudStorage
Imports GaldeLio.MyriadMediaEngineCore6.Library
Imports GaldeLio.MyriadMediaEngineCore6.Editing
Imports GaldeLio.Common6.UI.Interfaces

Partial Public Class Application
    Inherits System.Windows.Application
    Implements GaldeLio.MyriadDatabaseCore6.IAppCallback
    Implements INotifyPropertyChanged

#Region "Station Open and Close"

    ''' <summary>
    ''' Opens the given station
    ''' </summary>
    ''' <param name="newStation">The stationInfo of the station to open</param>
    ''' <param name="newMediaEngine">The Media Engine to play audio through</param>
    Friend Async Function OpenStationAsync(newStation As StationInfo, newMediaEngine As MediaEngine, firstOpen As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2()
        ' Checks run in this order: a null station returns False, and an already-open station
        ' returns True so a repeated open counts as success. A disabled station or a non-playout
        ' station shows a warning and returns False.
        If newStation Is Nothing Then
            ___BRDebug.ExitMethod("no Station Info specified")
            Return False
        ElseIf ActiveStations.ContainsKey(newStation.StationId) Then ' already open
            ___BRDebug.ExitMethod("Station already open")
            Return True
        ElseIf Not newStation.IsEnabled Then ' Validate that the station has been enabled properly
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.StationValueIsNotEnabledSoCannotBeOpenedText, newStation.StationName),
                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

            ___BRDebug.ExitMethod("no Station Info specified")
            Return False
        ElseIf newStation.StationType <> StationInfo.StationTypeEnum.PlayoutStation Then
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.StationValueIsNotEnabledSoCannotBeOpenedText, newStation.StationName),
                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            ___BRDebug.ExitMethod("no Station Info specified")
            Return False
        End If

        ___BRDebug.Append($"opening station: '{newStation.ToString}'")

        Dim db As MyriadDatabase = My.Application.MyriadDatabase
        ' The enabler code is read before anything is registered, so a missing code stops the open
        ' without leaving a partly created active station.
        Dim stationEnabler As StationEnablerCodeInfo = Await db.ReadStationEnablerCodeAsync(newStation.StationId, True, False, CmdLineSilent)
        ' Evaluation licences skip the enabler-code requirement entirely, and stationEnabler may
        ' then stay Nothing for the rest of the method.
        If Not My.Application.LicenseManager.IsEvaluationLicense AndAlso stationEnabler Is Nothing Then
            ' user might have added license to DB
            Dim msg As String = String.Format(My.Resources.DatabaseResources.ValueNeedsStationEnablerCodeBeforeCanBeOpenedInMyriadScheduleText, newStation.ToString)
            ' Only a first open with application or database settings permission offers to open
            ' station settings. Users without that permission are told to ask an administrator,
            ' and later opens just show a warning.
            If firstOpen Then
                If CurrentUser.MyriadPermissions.General.CanEditApplicationSettings OrElse CurrentUser.MyriadPermissions.General.CanEditDatabaseSettings Then
                    msg &= My.Resources.DatabaseResources.YouCanAddStationEnablerCodeInDatabaseSettingsDoYouWantToDoThisNowQuestionText
                    If MessageBox.Show(msg, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                        ' show the Database Settings for user to add the station Enabler ID to this station
                        Dim result As Boolean? = Await DbCoreUIShared.DisplayStationSettingsAsync(Nothing, db, newStation.StationId)
                        ' result is a Boolean?, so Nothing (cancelled) is treated as False here.
                        ' Clearing the cached code after a save makes the following read fetch the
                        ' code fresh from the database.
                        If result Then
                            db.RemoveStationEnablerCodeFromCache(newStation.StationId)
                        End If
                        ' The code is re-read after a Yes answer whether or not the settings were
                        ' saved.
                        stationEnabler = Await db.ReadStationEnablerCodeAsync(newStation.StationId, True, False, CmdLineSilent)
                    End If
                Else
                    msg &= String.Format(My.Resources.DatabaseResources.YouWillNeedToAskYourSystemAdministratorToAddStationEnablerCodeToThisStationViaDatabaseSettingsText, vbNewLine)
                    MessageBox.Show(msg, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                End If
            Else
                msg &= String.Format(My.Resources.DatabaseResources.YouCanAddStationEnablerCodeInDatabaseSettingsWindowOnStationsTabText, vbNewLine)
                MessageBox.Show(msg, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
            ' Only the Yes path can have filled the code in, so every other branch ends here with
            ' False.
            If stationEnabler Is Nothing Then
                Return False
            End If
        End If
        ' Settings are refreshed before the ActiveStationInfo is built, so the new object sees
        ' current station settings.
        db.RefreshStationSettings(newStation.StationId, CmdLineSilent)

        My.Application.ScheduleSettings.LastStationId = newStation.StationId

        ' A null engine falls back to the application's shared engine. CloseStationAsync only
        ' terminates engines that differ from the shared one, so this shared engine survives
        ' closing the station.
        If newMediaEngine Is Nothing Then
            newMediaEngine = MediaEngine    ' fall back to the application's media engine
        End If
        ' Create an active station object for these player
        Dim activeStation As New ActiveStationInfo(db, newStation, newMediaEngine, Nothing, My.Application.DirectoryDatabase, Me, CmdLineSilent)
        ' Holds the enabler code on the view model; under an evaluation licence this can be
        ' Nothing.
        activeStation.StationInfoViewModel.EnablerCodeInfo = stationEnabler
        ' Item counts are read for the station's FamilyStationId, not its own StationId.
        db.ScheduleStorage.ReadStationsItemCounts(activeStation.StationInfo.FamilyStationId, CmdLineSilent)

        ' Add the new active station
        My.Application.AddActiveStation(activeStation)

        ' This runs after AddActiveStation so that each refreshed station list includes the newly
        ' opened station.
        My.Application.AllMainWindows.ForEach(
                Sub(w As IMainWindowBasic)
                    w.StationListView_RefreshStations()
                End Sub)

        ' get any newly opened tiles
        If My.Application?.ActiveTiles IsNot Nothing Then
            ' Collects database and station tiles into a list; tiles of any other type are left
            ' untouched.
            Dim activeDatabase As List(Of IViewTile) = Aggregate t In My.Application.ActiveTiles
                                                       Where TypeOf t Is IViewTileDatabaseBasic OrElse
                                                             TypeOf t Is IViewTileDatabase OrElse
                                                             TypeOf t Is IViewTileStation
                                                       Into ToList
            If activeDatabase IsNot Nothing AndAlso activeDatabase.Count > 0 Then
                For Each t In activeDatabase
                    If TypeOf t Is IViewTileStation Then
                        Dim ts As IViewTileStation = DirectCast(t, IViewTileStation)
                        ' Unlocked station tiles (LockToStationId -1) switch to the newly opened
                        ' station. Locked tiles keep their station, but their attributes id is
                        ' recomputed either way.
                        If ts.LockToStationId = -1 Then ts.StationId = activeStation.StationInfo.StationId
                        ts.AttributesStationId = db.GetStationAttributesId(ts.StationId)
                    End If
                    ' Any collected tile that is also a Qae tile gets the new Qae when its
                    ' StationId matches. This includes tiles that were just switched over above.
                    Dim tqae As IViewTileQae = TryCast(t, IViewTileQae)
                    If tqae IsNot Nothing Then
                        If tqae.StationId = activeStation.StationInfo.StationId Then
                            tqae.Qae = activeStation.Qae
                        End If
                    End If
                Next
            End If
        End If

        UpdateLicenseManagerAppData()
        ' Message boxes are re-enabled after an open unless the app is running silently, while
        ' closing a station suppresses them again.
        If Not My.Application.CmdLineSilent Then
            My.Application.SuppressApplicationMessageBoxes = False
        End If
        ___BRDebug.ExitMethod2(, "Completed")
        Return True
    End Function

    Friend Async Function CloseStationAsync(activeStation As ActiveStationInfo, reason As CloseStationReasonEnum, shuttingDown As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2()
        If activeStation Is Nothing Then
            ___BRDebug.ExitMethod2(, "Not a valid station")
            Return False
        End If
        ' The id is captured up front because activeInfo is cleared and the station is removed
        ' later, while tiles still need the id.
        Dim stationId As Integer = activeStation.StationInfo.StationId
        ' Outside shutdown, a running Qae blocks the close and returns False. During shutdown, the
        ' close goes ahead and the Qae is stopped below.
        If Not shuttingDown Then
            If activeStation?.Qae IsNot Nothing AndAlso CType(activeStation.Qae, QaeBase).QaeState.IsRunning Then
                Return False
            End If
        End If

        With My.Application
            ' The close event is tracked even if the station turns out not to be open.
            .AppMetrics.TrackEvent("CloseStation", Metrics.GetPropertiesFromPairsArray("reason", reason.ToString))

            ' A station that is not open counts as already closed, so the method returns True.
            If Not .ActiveStations.ContainsKey(stationId) Then
                ___BRDebug.ExitMethod2(, My.Resources.DatabaseResources.StationNotOpenText)
                Return True
            End If

            .AllMainWindows.ForEach(
                    Sub(w As IMainWindowBasic)
                        w.StationListView_RefreshStations()
                    End Sub)

            ' Closes segue editor, log, report and schedule log windows, plus every window owned
            ' by MainWindow, before the station's resources are released.
            For Each w As Window In .Windows
                If TypeOf w Is SegueEditorWindow Or TypeOf w Is LogWindow Or TypeOf w Is MediaReportWindow Or
                        TypeOf w Is Reports.ReportWindow Or TypeOf w Is ScheduleLogWindow OrElse w.Owner Is MainWindow Then
                    w.Close()
                End If
            Next

            Dim activeInfo As ActiveStationInfo = activeStation
            ' A running Qae is put into standby and then terminated. Whether or not it was
            ' running, the log's QaeState and the station's Qae reference are cleared.
            If activeInfo.Qae IsNot Nothing Then
                If CType(activeInfo.Qae, QaeBase).QaeState.IsRunning Then
                    activeInfo.Qae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.CloseStation, True)
                    activeInfo.Qae.TerminateQae()
                End If
                DirectCast(activeInfo.MyriadLog, MyriadLog).QaeState = Nothing
                activeInfo.Qae = Nothing
            End If

            ' An application will hold the media engine open after playback until it has been told explicitly to close
            ' the media engine. Here we make sure it closes
            If activeInfo.MediaEngine IsNot .MediaEngine Then
                ' Only a station-specific engine is terminated; the application's shared engine is
                ' left running.
                Await TerminateMediaEngineAsync(activeInfo.MediaEngine)
                activeInfo.MediaEngine = Nothing
            End If

            ' Connections are closed before the station is removed from the active list.
            Await activeInfo.CloseConnectionsAsync()

            activeInfo = Nothing
            .RemoveActiveStation(stationId)

            If My.Application?.ActiveTiles IsNot Nothing Then
                ' Unlike the open path, this also collects split-station and split-manager tiles,
                ' so their split references can be released.
                Dim activeDatabase As List(Of IViewTile) = Aggregate t In My.Application.ActiveTiles
                                           Where TypeOf t Is IViewTileDatabaseBasic OrElse
                                                         TypeOf t Is IViewTileDatabase OrElse
                                                         TypeOf t Is IViewTileSplitStation OrElse
                                                         TypeOf t Is IViewTileSplitManager OrElse
                                                         TypeOf t Is IViewTileStation
                                           Into ToList
                If activeDatabase IsNot Nothing AndAlso activeDatabase.Count > 0 Then
                    For Each t In activeDatabase
                        Dim tqae As IViewTileQae = TryCast(t, IViewTileQae)
                        If tqae IsNot Nothing Then
                            ' Each tile bound to the closed station drops its reference to that
                            ' station's Qae, split player or split manager.
                            If tqae.StationId = stationId Then
                                tqae.Qae = Nothing
                            End If
                        End If
                        Dim tSplit As IViewTileSplitStation = TryCast(t, IViewTileSplitStation)
                        If tSplit IsNot Nothing Then
                            If tSplit.StationId = stationId Then
                                tSplit.SplitPlayer = Nothing
                            End If
                        End If
                        Dim tManager As IViewTileSplitManager = TryCast(t, IViewTileSplitManager)
                        If tManager IsNot Nothing Then
                            If tManager.StationId = stationId Then
                                tManager.SplitManager = Nothing
                            End If
                        End If
                        Dim ts As IViewTileStation = TryCast(t, IViewTileStation)
                        If ts IsNot Nothing Then
                            ' Station tiles showing the closed station are reset to StationId -1
                            ' with attributes id 0.
                            If ts.StationId = stationId Then
                                ts.StationId = -1
                                ts.AttributesStationId = 0
                            End If
                        End If
                    Next
                End If
            End If

            ' Refreshed again after removal, so each main window's station list no longer includes
            ' the closed station.
            .AllMainWindows.ForEach(
                    Sub(w As IMainWindowBasic)
                        w.StationListView_RefreshStations()
                    End Sub)

            UpdateLicenseManagerAppData()
            ' Message boxes stay suppressed after a close until a later non-silent open clears the
            ' flag.
            .SuppressApplicationMessageBoxes = True

            ' Terminate runs last, on the caller's original reference, after the station has been
            ' removed and every tile has been detached from it.
            activeStation.Terminate()
        End With
        ___BRDebug.ExitMethod2()
        Return True
    End Function

#End Region


End Class
