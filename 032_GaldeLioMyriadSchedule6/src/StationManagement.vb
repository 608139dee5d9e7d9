' Shared helpers open station-scoped editing windows: category decks, the AutoPlayer schedule,
' clock assignments, clocks and station rules, plus an advert log import and a new media item
' editor. Most of them first refuse a child station (one whose ParentStationId is set) with a
' warning naming its parent. They then search Application.Current.Windows for a window already
' open for the same station or element and bring it forward. Otherwise they preload item counts
' through ReadStationsItemCounts and show a new non-modal window. All of them share the database,
' current user and directory database held on My.Application. Two browser windows receive
' EditClockAssignmentSet or EditStationRulesAsync as EditItemMethodDelegate, so editing an item in
' a browser calls back into this class.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadSchedule6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule.Rules
Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer
Imports GaldeLio.MyriadPlayoutCore6.UI.Media

Public Class StationManagement

    ''' <summary>
    ''' Returns True only when a station is given and the application has a database loaded.
    ''' </summary>
    Public Shared Function CanShowCategoryDecks(station As ActiveStationInfo) As Boolean
        If station Is Nothing Then
            Return False
        ElseIf My.Application.MyriadDatabase Is Nothing Then
            Return False
        ElseIf station Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows the deck browser
    ''' </summary>
    ''' <param name="parentWindow">Parent window</param>
    ''' <param name="station">Station</param>
    ''' <param name="itemType">Item type to show. Must be a category</param>
    Friend Shared Sub ShowCategoryDeckBrowser(parentWindow As Window, station As ActiveStationInfo, itemType As MediaItemTypes)
        ' Returns silently when no database is loaded; station must not be Nothing, because its
        ' StationInfo is read on the next line.
        If My.Application.MyriadDatabase Is Nothing Then Exit Sub
        Dim mediaDeckWindow As New MediaDeckWindow(My.Application.MyriadDatabase, station.StationInfo.StationId, itemType, My.Application.CurrentUser, My.Application) With {.Owner = parentWindow}
        ' The null-conditional chain leaves menuOption Nothing when there is no user or no
        ' preferences, and then no size is restored or saved.
        Dim menuOption = My.Application.CurrentUser?.Preferences?.ScheduleEdit
        ' Centring is done here and again after the saved size is applied, so the final position
        ' matches the final width and height.
        HelperWpf.CenterOverElement(mediaDeckWindow, parentWindow)
        If menuOption IsNot Nothing Then
            Dim rect = My.Application.CurrentUser.Preferences.ScheduleEdit.LastMediaDeckWindowPosition
            ' A zero width is treated as no saved size, and the window keeps its default size.
            ' Only width and height are restored, because the left and top positions are replaced
            ' by the centring below.
            If rect.Width > 0 Then
                mediaDeckWindow.Width = rect.Width
                mediaDeckWindow.Height = rect.Height
            End If
            ' Saves the window bounds into the same preferences object on close, and the next call
            ' reads them back from LastMediaDeckWindowPosition.
            AddHandler mediaDeckWindow.Closed, Sub(a0, a1) menuOption.LastMediaDeckWindowPosition = New Rect(mediaDeckWindow.Left, mediaDeckWindow.Top, mediaDeckWindow.Width, mediaDeckWindow.Height)
        End If
        HelperWpf.CenterOverElement(mediaDeckWindow, parentWindow)
        mediaDeckWindow.Show()
    End Sub

    ''' <summary>
    ''' Serves as the clock assignment browser's EditItemMethodDelegate; sender is the browser
    ''' window and becomes the owner of the assignment window.
    ''' </summary>
    Private Shared Sub EditClockAssignmentSet(sender As Object, stationInfo As StationInfo, item As IScheduleElement)
        Dim database = My.Application.MyriadDatabase
        ' A window matches only when both its station id and the set's ElementReference equal the
        ' requested ones, so different sets of one station can be open side by side.
        Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is ClockAssignmentSetWindow AndAlso CType(w, ClockAssignmentSetWindow).AssignmentViewModel?.Station.StationId = stationInfo.StationId AndAlso CType(w, ClockAssignmentSetWindow).AssignmentViewModel.ClockAssignmentSet.ElementReference = item.ElementReference)
        Dim existingAssignmentWindow = existingWindow.Select(Function(w) CType(w, ClockAssignmentSetWindow)).FirstOrDefault
        If existingAssignmentWindow IsNot Nothing Then
            ' A failure to focus or activate is swallowed, so the request simply ends with the
            ' existing window left as it is.
            Try
                existingAssignmentWindow.Focus()
                existingAssignmentWindow.Activate()
            Catch ex As Exception

            End Try
        Else
            'Load item counts
            database.ScheduleStorage.ReadStationsItemCounts(stationInfo.StationId, False)

            ' Item counts for the station are read before the window is built. The assignment grid
            ' is shown only when the LogEnabled feature is allowed.
            Dim add As New ClockAssignmentSetWindow(database, stationInfo, My.Application.CurrentUser,
                                                    My.Application.DirectoryDatabase, My.Application, item.ElementReference) With {.Owner = sender, .ShowClockAssignmentGrid = My.Application.AllowedFeatures.LogEnabled}
            ' For a negative reference, a passed ClockAssignmentSet replaces the window's set. Any
            ' other element type only lends its ElementName as the set name.
            If item.ElementReference < 0 Then
                If TypeOf item Is ClockAssignmentSet Then
                    add.AssignmentViewModel.ClockAssignmentSet = CType(item, ClockAssignmentSet)
                Else
                    CType(add.AssignmentViewModel.ClockAssignmentSet, ClockAssignmentSetInfo).SetName = item.ElementName
                End If
            End If
            add.Show()
        End If
    End Sub

    ''' <summary>
    ''' Runs synchronously and does nothing when station is Nothing. The new window is built from
    ''' the shared AutoPlayerViewModel, so the station argument only drives the child check, the
    ''' existing-window match and the count loading.
    ''' </summary>
    Friend Shared Sub EditAutoPlayerScheduleAsync(parentWindow As Window, station As ActiveStationInfo)
        Dim database = My.Application.MyriadDatabase
        If station IsNot Nothing Then
            If station.StationInfo.ParentStationId IsNot Nothing Then
                Dim parentName As String = Nothing
                ' The parent is shown by quoted name when it is found among the database's
                ' stations, otherwise by id; for example, a parent id of 5 that is not found gives
                ' "Station ID: 5".
                Dim parentStation = database.Stations.Item(station.StationInfo.ParentStationId.Value)
                If parentStation IsNot Nothing Then
                    parentName = String.Format("'{0}'", parentStation.StationName)
                Else
                    parentName = String.Format("Station ID: {0}", station.StationInfo.ParentStationId.Value)
                End If
                ' The resource text takes the parent name as {0} and a line feed as {1}.
                MessageBox.Show(String.Format(DatabaseResources.CannotEditAutoPlayerScheduleHereBecauseThisStationIsAChildYouWillNeedToChangeToThatStationToEditClockAssignmentsText, parentName, vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            ' Windows are matched on their view model's context StationId; a window without a view
            ' model or context does not match.
            Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is EditAutoPlayerScheduleWindow AndAlso CType(w, EditAutoPlayerScheduleWindow).ViewModel?.Context?.StationId = station.StationInfo.StationId)
            Dim existingAutoPlayerWindow = existingWindow.Select(Function(w) CType(w, EditAutoPlayerScheduleWindow)).FirstOrDefault
            If existingAutoPlayerWindow IsNot Nothing Then
                Try
                    existingAutoPlayerWindow.Focus()
                    existingAutoPlayerWindow.Activate()
                Catch ex As Exception

                End Try
            Else
                Dim add As Window = Nothing
                'Load item counts
                database.ScheduleStorage.ReadStationsItemCounts(station.StationInfo.StationId, False)
                add = New EditAutoPlayerScheduleWindow(My.Application.AutoPlayerViewModel)
                add.Owner = parentWindow
                add.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs as Async Sub, so callers cannot await it. It requires the station's database to be the
    ''' concrete MyriadDatabase type, because AdvertBreaksStorage is read from it.
    ''' </summary>
    Friend Shared Async Sub ImportAdvertLogsAsync(sender As Object, station As ActiveStationInfo)
        If station IsNot Nothing AndAlso TypeOf station.MyriadDatabase Is MyriadDatabase Then
            Dim database = DirectCast(station.MyriadDatabase, MyriadDatabase)
            ' The default range covers all of tomorrow; for example, at 14:30 on day 10 it runs
            ' from day 11 00:00:00 to day 11 23:59:59.
            Dim tomorrow = DateTime.Now.Date.AddDays(1)
            Dim dateRangeEnd = tomorrow.AddDays(1).AddSeconds(-1)
            ' The import runs only when the dialog returns True, using tomorrow and dateRangeEnd
            ' as they stand after the call.
            If Common6.UI.SelectDateTimeRangeWindow.Show(sender, tomorrow, dateRangeEnd, DatabaseResources.WhatDateRangeDoYouWantAdvertBreaksToBeReImportedForQuestionText, "Select date/time", Nothing) Then
                Using New WaitCursor
                    ' Both ends are local times converted to UTC before they are passed to the
                    ' import.
                    Dim result = Await database.AdvertBreaksStorage.ImportFromLogFilesAsync(station.StationInfo.StationId, tomorrow.ToUniversalTime, dateRangeEnd.ToUniversalTime, Nothing, False)
                    ' A Nothing result shows no message at all; a False Result shows
                    ' FailOrExceptionMessage in a warning.
                    If result Is Nothing Then
                    ElseIf result.Result Then
                        MessageBox.Show(DatabaseResources.AllAvailableAdvertBreaksHaveBeenImportedFromAdvertLogFilesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                    Else
                        MessageBox.Show(String.Format(DatabaseResources.AdvertBreaksCouldNotBeImported0Text, result.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a new media item
    ''' </summary>
    ''' <param name="parentWindow">Parent window. Can be Nothing</param>
    ''' <param name="station">Station</param>
    ''' <param name="itemType">Item type. Must be a category</param>
    Friend Shared Async Function AddNewMediaItemAsync(parentWindow As Window, station As ActiveStationInfo, itemType As MediaItemTypes) As Task
        ' Finds the first free media id in the item type's range. An id of zero or less means none
        ' was found, and the method then returns without any message.
        Dim database = My.Application.MyriadDatabase
        Dim newId = database.Media.FindFirstAvailableIdByItemType(itemType, False, False, False)
        If newId <= 0 Then

        Else
            ' The current user must be allowed to edit the new id before the editor opens;
            ' otherwise a warning names the item type through EnumName.
            If DbCoreShared.CanEditMediaItem(newId, My.Application.CurrentUser, True) = False Then
                MessageBox.Show(String.Format(DatabaseResources.UserNotAuthorisedToAddNewMediaItemToRangeErrorText, itemType.EnumName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Else
                'Use the shared method to open the smooth edit window
                Using New WaitCursor
                    ' The wait cursor stays until the awaited editor call returns. station must
                    ' not be Nothing, because its StationId is passed to the editor.
                    Await DesktopAppShared.EditMediaItemAsync(parentWindow, newId, Nothing, EditMediaTypeEnum.Undefined, station.StationInfo.StationId)
                End Using
            End If
        End If
    End Function

    ''' <summary>
    ''' Which window opens depends on the station's enabler code. With SchedulePlus, a browser of
    ''' clock assignment sets opens and edits items through EditClockAssignmentSet. Otherwise a
    ''' single ClockAssignmentSetWindow opens with reference 0.
    ''' </summary>
    Friend Shared Async Sub EditClockAssignmentsAsync(parentWindow As Window, station As ActiveStationInfo)
        Dim database = My.Application.MyriadDatabase
        Dim enablerCode As StationEnablerCodeInfo = Nothing
        If station IsNot Nothing Then
            If station.StationInfo.ParentStationId Is Nothing Then
            Else
                Dim parentName As String = Nothing
                Dim parentStation = database.Stations.Item(station.StationInfo.ParentStationId.Value)
                If parentStation IsNot Nothing Then
                    parentName = String.Format("'{0}'", parentStation.StationName)
                Else
                    parentName = String.Format("Station ID: {0}", station.StationInfo.ParentStationId.Value)
                End If
                MessageBox.Show(String.Format(DatabaseResources.YouCannotEditClockAssignmentsHereBecauseThisStationIsAChildYouWillNeedToChangeToThatStationToEditClockAssignmentsText, parentName, vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
            ' The enabler code is read only after the child check passes; a Nothing code is
            ' handled the same as one without SchedulePlus.
            enablerCode = Await database.ReadStationEnablerCodeAsync(station.StationInfo.StationId, False, False, False)
            If enablerCode IsNot Nothing AndAlso enablerCode.SchedulePlus Then
                ' The browser match requires both the station id and the ClockAssignmentSet
                ' element type, so a station rules browser for the same station does not match.
                Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow) AndAlso CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow).StationInfo.StationId = station.StationInfo.StationId AndAlso CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow).ScheduleElementType = ScheduleElementTypeEnum.ClockAssignmentSet
                Dim existingClockWindow = existingWindow.Select(Function(w) CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow)).FirstOrDefault
                If existingClockWindow IsNot Nothing Then
                    Try
                        existingClockWindow.Focus()
                        existingClockWindow.Activate()
                    Catch ex As Exception

                    End Try
                Else
                    Dim add As New GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow(database, station.StationInfo, My.Application.CurrentUser, enablerCode.SchedulePlus, My.Application.DirectoryDatabase, My.Application, ScheduleElementTypeEnum.ClockAssignmentSet) With {.Owner = parentWindow}
                    If parentWindow IsNot Nothing Then
                        HelperWpf.CenterOverElement(add, parentWindow)
                    End If
                    ' The delegate is set before Show, so items the browser opens for editing go
                    ' through EditClockAssignmentSet.
                    add.EditItemMethodDelegate = AddressOf EditClockAssignmentSet
                    add.Show()
                    If parentWindow IsNot Nothing Then
                        ' Returns focus to the parent window when the browser closes; errors
                        ' raised while focusing are ignored.
                        AddHandler add.Closed, Sub(s, e)
                                                   Try
                                                       parentWindow.Focus()
                                                   Catch ex As Exception

                                                   End Try
                                               End Sub
                    End If
                End If
            Else
                ' Unlike EditClockAssignmentSet, any assignment window for the station matches
                ' here, whatever its element reference.
                Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is GaldeLio.MyriadDatabaseCore6.UI.Schedule.ClockAssignmentSetWindow) AndAlso CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ClockAssignmentSetWindow).AssignmentViewModel?.Station.StationId = station.StationInfo.StationId
                Dim existingAssignmentWindow = existingWindow.Select(Function(w) CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ClockAssignmentSetWindow)).FirstOrDefault
                If existingAssignmentWindow IsNot Nothing Then
                    Try
                        existingAssignmentWindow.Focus()
                        existingAssignmentWindow.Activate()
                    Catch ex As Exception

                    End Try
                Else
                    'Load item counts
                    database.ScheduleStorage.ReadStationsItemCounts(station.StationInfo.StationId, False)

                    ' Reference 0 is passed, and the grid depends on the LogEnabled feature in the
                    ' same way as in EditClockAssignmentSet.
                    Dim add As New GaldeLio.MyriadDatabaseCore6.UI.Schedule.ClockAssignmentSetWindow(database, station.StationInfo, My.Application.CurrentUser,
                                                                                                           My.Application.DirectoryDatabase, My.Application, 0) With {.Owner = parentWindow, .ShowClockAssignmentGrid = My.Application.AllowedFeatures.LogEnabled}
                    If parentWindow IsNot Nothing Then
                        AddHandler add.Closed, Sub(s, e)
                                                   Try
                                                       parentWindow.Focus()
                                                   Catch ex As Exception

                                                   End Try
                                               End Sub
                    End If
                    add.Show()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires a current user with CanEditScheduleClocks; otherwise nothing happens. An open clock
    ''' window is matched on ClockReference alone, not on the station.
    ''' </summary>
    Public Shared Async Sub EditClockAsync(sender As Object, stationInfo As StationInfo, item As IScheduleElement)
        If My.Application.CurrentUser IsNot Nothing AndAlso My.Application.CurrentUser.MyriadPermissions.General.CanEditScheduleClocks Then
            Dim clockReference = item.ElementReference
            Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is EditClockWindow) AndAlso CType(w, EditClockWindow).Clock?.ClockReference = clockReference
            Dim existingClockWindow = existingWindow.Select(Function(w) CType(w, EditClockWindow)).FirstOrDefault
            If existingClockWindow IsNot Nothing Then
                Try
                    existingClockWindow.Focus()
                    existingClockWindow.Activate()
                Catch ex As Exception

                End Try
            Else
                Dim enableSettings As EditClockWindow.EnableClockSettingsFlags = EditClockWindow.EnableClockSettingsFlags.All
                Dim database = My.Application.MyriadDatabase
                ' The clock is read against the id returned by GetStationAttributesId, while the
                ' EPG feature check uses the station's own StationId.
                Dim stationId = database.GetStationAttributesId(stationInfo.StationId)
                ' When ReadClock returns Nothing or a Nothing Result, clock stays Nothing and no
                ' window opens and no message is shown.
                Dim clock = database.ScheduleStorage.ReadClock(clockReference, Nothing, stationId, False, False)?.Result
                If clock IsNot Nothing Then
                    Dim epgEnabled = Await database.IsStationFeatureEnabledAsync(stationInfo.StationId, EnablerCodeFeaturesFlags.Epg)
                    ' The editor is owned by and centred over the main window, not the sender.
                    ' StoreClockInDatabase makes it write the clock to the database.
                    Dim edit As New EditClockWindow(database, stationInfo, clock, enableSettings, epgEnabled, My.Application.DirectoryDatabase, My.Application.CurrentUser, Nothing) With {.Owner = My.Application.MainWindow, .StoreClockInDatabase = True}
                    HelperWpf.CenterOverElement(edit, My.Application.MainWindow)
                    edit.Show()
                Else
                    'Nothing to be done
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the station rules browser, or a warning for a child station. Edits from the browser go
    ''' to EditStationRulesAsync.
    ''' </summary>
    Friend Shared Async Sub ShowStationRulesBrowserAsync(parentWindow As Window, station As ActiveStationInfo)
        If station Is Nothing Then
            'Nothing to be done
        ElseIf station.StationInfo.ParentStationId IsNot Nothing Then
            Dim parentName As String = Nothing
            Dim parentStation = My.Application.MyriadDatabase.Stations.Item(station.StationInfo.ParentStationId.Value)
            If parentStation IsNot Nothing Then
                parentName = String.Format("'{0}'", parentStation.StationName)
            Else
                parentName = String.Format("Station ID: {0}", station.StationInfo.ParentStationId.Value)
            End If
            MessageBox.Show(String.Format(RuleResources.CannotEditChildStationRulesErrorText, parentName, vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            ' The browser match requires the StationRules element type, so a clock assignment
            ' browser for the same station does not match.
            Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow) AndAlso CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow).StationInfo.StationId = station.StationInfo.StationId AndAlso CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow).ScheduleElementType = ScheduleElementTypeEnum.StationRules
            Dim existingRuleBrowserWindow = existingWindow.Select(Function(w) CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow)).FirstOrDefault
            If existingRuleBrowserWindow IsNot Nothing Then
                Try
                    existingRuleBrowserWindow.Focus()
                    existingRuleBrowserWindow.Activate()
                Catch ex As Exception

                End Try
            Else
                ' The enabler code is read for FamilyStationId, and only when no browser is
                ' already open.
                Dim enablerCode = Await My.Application.MyriadDatabase.ReadStationEnablerCodeAsync(station.StationInfo.FamilyStationId, False, False, False)
                Dim enableVirtualCategories As Boolean = enablerCode IsNot Nothing AndAlso enablerCode.SchedulePlus
                ' TryCast passes Nothing as the callback if the application does not implement
                ' IAppCallback.
                Dim edit As New GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleElementBrowserWindow(My.Application.MyriadDatabase, station.StationInfo, My.Application.CurrentUser, enableVirtualCategories, My.Application.DirectoryDatabase, TryCast(My.Application, IAppCallback), ScheduleElementTypeEnum.StationRules) With {.Owner = parentWindow, .EditItemMethodDelegate = AddressOf EditStationRulesAsync}
                edit.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when either argument is Nothing. A child station gets the same warning as in
    ''' the rules browser.
    ''' </summary>
    Friend Shared Async Sub EditStationRulesAsync(sender As Object, stationInfo As StationInfo, rules As IScheduleElement)
        If stationInfo Is Nothing OrElse rules Is Nothing Then
        ElseIf stationInfo.ParentStationId IsNot Nothing Then
            Dim parentName As String = Nothing
            Dim parentStation = My.Application.MyriadDatabase.Stations.Item(stationInfo.ParentStationId.Value)
            If parentStation IsNot Nothing Then
                parentName = String.Format("'{0}'", parentStation.StationName)
            Else
                parentName = String.Format("Station ID: {0}", stationInfo.ParentStationId.Value)
            End If
            MessageBox.Show(String.Format(RuleResources.CannotEditChildStationRulesErrorText, parentName, vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            ' An open rules window matches only on both its rules' StationId and the
            ' ElementReference.
            Dim existingWindow = From w In Application.Current.Windows.Cast(Of Object) Where (TypeOf w Is StationRulesWindow) AndAlso CType(w, StationRulesWindow).StationRules.StationId = stationInfo.StationId AndAlso CType(w, StationRulesWindow).StationRules.ElementReference = rules.ElementReference
            Dim existingB3RulesComponentWindow = existingWindow.Select(Function(w) CType(w, GaldeLio.MyriadDatabaseCore6.UI.Schedule.Rules.StationRulesWindow)).FirstOrDefault
            If existingB3RulesComponentWindow IsNot Nothing Then
                Try
                    existingB3RulesComponentWindow.Focus()
                    existingB3RulesComponentWindow.Activate()
                Catch ex As Exception

                End Try
            Else
                ' Item counts and the enabler code use FamilyStationId, while the station settings
                ' below are read with StationId.
                Dim database = My.Application.MyriadDatabase
                'Load item counts
                database.ScheduleStorage.ReadStationsItemCounts(stationInfo.FamilyStationId, False)

                'Get enabler code
                Dim enablerCode = Await database.ReadStationEnablerCodeAsync(stationInfo.FamilyStationId, False, False, False)
                Dim enableVirtualCategories As Boolean = enablerCode IsNot Nothing AndAlso enablerCode.SchedulePlus
                ' The value comes from the station's own Scheduling settings and is passed to the
                ' rules window constructor as its last argument.
                Dim enablePostLog As Nullable(Of Boolean) = database.GetStationSettings(stationInfo.StationId, True)?.Scheduling?.EnableVirtualCategories

                'Get station rules
                Dim stationRules = CType(Nothing, StationRules)

                ' The rules are taken from the first source that applies: the family's default
                ' rules, the passed element itself when its reference is 0, or a read by
                ' reference.
                If rules Is Nothing Then
                    stationRules = Await database.ScheduleStorage.ReadDefaultStationRulesAsync(stationInfo.FamilyStationId, False)
                ElseIf rules.ElementReference = Nothing Then
                    stationRules = rules
                Else
                    stationRules = Await database.ScheduleStorage.ReadStationRulesAsync(rules.ElementReference, False)
                End If
                ' If none of the sources yields rules, a new default record for the family station
                ' is made, using the same virtual category flag.
                If stationRules Is Nothing Then
                    'Create a new default record
                    stationRules = database.ScheduleStorage.GetNewStationRules(stationInfo.FamilyStationId, enableVirtualCategories, False)
                End If
                Dim rulesWindow As New StationRulesWindow(My.Application.MyriadDatabase, stationInfo, My.Application.CurrentUser, enableVirtualCategories, enablePostLog.Value)
                ' The rules window takes the sender's owner rather than the sender, so it is not
                ' owned by the browser; a sender that is not a Window leaves it unowned.
                If TypeOf sender Is Window Then
                    rulesWindow.Owner = CType(sender, Window).Owner
                End If
                ' The rules are assigned after construction and before Show, so the window opens
                ' showing them.
                rulesWindow.StationRules = stationRules
                rulesWindow.Show()
            End If
        End If
    End Sub

End Class
