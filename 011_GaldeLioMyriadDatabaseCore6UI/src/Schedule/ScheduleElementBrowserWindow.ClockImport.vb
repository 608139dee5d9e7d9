' Imports clocks and clock assignment sets from an IxdeLin database on a SQL Server into the
' current station's schedule storage. It also keeps the single default flag among the listed
' schedule elements in step with storage, and reloads the listed elements. The import runs in a
' fixed order: connection settings, database choice, connection test, clocks, then assignment
' sets, because the assignment sets are read against the clock list loaded just before them. The
' default-flag handler writes to storage first and updates the in-memory items only afterwards,
' while the reload replaces AllItems as a whole rather than editing it.
Imports System.Collections.ObjectModel
Imports System.Net.Http
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Directory
Imports GaldeLio.Common6.Editing
Imports GaldeLio.Common6.Metrics.WindowWatching
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Metrics
Imports GaldeLio.Common6.UI.Windows
Imports GaldeLio.Directory6.Id3Tagger
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Telerik.Windows
Imports Telerik.Windows.Controls
Imports System.Collections.Generic
Imports System.Windows
Imports System.Net.Mail
Imports GongSolutions.Wpf.DragDrop
Imports CsvHelper.Configuration.Attributes
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage.SqliteScheduleStorageService

Namespace Schedule
Partial Public Class ScheduleElementBrowserWindow
    Inherits Window

    ''' <summary>
    ''' Import all the clocks from another database, using IxdeLin Database format.
    ''' </summary>
    Private Async Sub ImportClocksFromIxdeLin()
        Dim LoginInfo As New SqlConnectionSettings
        Dim LoginWindow As New SqlConnectionSettingsWindow() With {.Owner = Me}
        ' Cancelling the settings dialog ends the import before any server is contacted; the
        ' LoginInfo it fills is reused for enumeration, the connection test and the connection
        ' string.
        If SqlConnectionSettingsWindow.Show(Me, LoginInfo) = False Then Exit Sub
        Dim Database As String = ""
        Dim Databases As List(Of String) = Nothing
        ' The wait cursor stays up for the whole import, including the message boxes shown inside
        ' this Using block, and is restored however the method exits.
        Using WaitCursor As New WaitCursor
            Try
                ' A failure while listing databases is reported with the server instance name and
                ' ends the import.
                Databases = IxdeLinDatabase.EnumerateDatabases(LoginInfo, Nothing)
            Catch ex As Exception
                ReportError(String.Format(DatabaseResources.ReadingIxdeLinDatabasesOnSqlServerValueText,
                                          LoginInfo.ServerNameInstance), ex, False)
                Exit Sub
            End Try
            ' Zero databases stops with a notice, exactly one is used without asking, and two or
            ' more open a chooser.
            If Databases.Count = 0 Then
                MessageBox.Show(DatabaseResources.NoIxdeLinDatabasesOnThisSqlServerText, GetApplicationTitle,
                                MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Exit Sub
            Else
                If Databases.Count = 1 Then
                    Database = Databases.First
                Else
                    ' Choose which IxdeLin database to import from:
                    Dim Items As New Dictionary(Of String, Object)
                    ' Each database name is both key and value, so the chooser displays the name
                    ' and hands back that same name as the selected item.
                    For Each Name As String In Databases
                        Items.Add(Name, Name)
                    Next
                    Dim DialogParams As New SelectItemWindow.SelectItemParams With {
                        .DialogTitle = DatabaseResources.SelectIxdeLinDatabaseText,
                        .DisplayKey = True
                    }
                    Dim DatabaseSelector As New SelectItemWindow(Items) With {.Owner = Me, .Parameters = DialogParams}
                    If DatabaseSelector.ShowDialog <> True Then Exit Sub
                    ' The chooser writes its choice back into the parameters object, so
                    ' SelectedItem is read from DialogParams after the dialog closes.
                    Database = DialogParams.SelectedItem
                End If
            End If
            ' The chosen database is tested before anything is read; a failed test ends the import
            ' with no further message from this method.
            If Await LoginInfo.TestDatabaseConnectionAsync(Database, 10, False) = False Then Exit Sub
            ' The server's connection string is reused with only the initial catalog switched to
            ' the chosen database.
            Dim csb As New SqlClient.SqlConnectionStringBuilder(LoginInfo.ConnectionString) With {.InitialCatalog = Database}
            Dim Source As New IxdeLinDatabase(csb.ToString, MyriadDatabase)
            Dim AppTitle As String = GetApplicationTitle()
            Dim Clocks As List(Of NMClock) = Nothing
            ' Load and import Clocks:
            Clocks = Await Source.ReadClocksAsync(StationInfo.FamilyStationId, Nothing)
            If HasItems(Clocks) Then
                Dim Problems As New List(Of String)
                For Each Clock As NMClock In Clocks
                    ' The prefix is applied before writing, so a clock named Breakfast is stored
                    ' and, on failure, reported as "NM: Breakfast".
                    Clock.ClockName = "NM: " & Clock.ClockName
                    ' A write whose Result is False records the prefixed name and the loop carries
                    ' on with the remaining clocks.
                    If MyriadDatabase.ScheduleStorage.WriteClock(Clock, WriteFlags.None).Result = False Then Problems.Add(Clock.ClockName)
                Next
                If Problems.Count >= Clocks.Count Then
                Else
                    Dim ClockInfos As List(Of ClockInfo) = Await MyriadDatabase.ScheduleStorage.ReadClockInfosAsync(StationInfo.FamilyStationId, False, True)
                    Dim NewClockInfos As New ObservableCollection(Of ClockInfo)
                    If ClockInfos IsNot Nothing AndAlso ClockInfos.Count > 0 Then
                        NewClockInfos.AddRange(ClockInfos)
                    End If
                End If
                If Problems.Any = True Then
                    ' Up to 10 failures are listed by name, one per line; 11 or more are
                    ' summarised as a count, for example 12 out of 40 clocks read.
                    If Problems.Count <= 10 Then
                        MessageBox.Show(String.Format(DatabaseResources.FollowingClocksDidNotImportValuesText,
                                    vbLf, Join(Problems.ToArray, vbLf)),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Else
                        MessageBox.Show(String.Format(DatabaseResources.ValueOfCountClocksDidNotImportText,
                                    Problems.Count, Clocks.Count),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If
                Else
                    ' Reached only when every clock was written, so the count read is also the
                    ' count imported.
                    MessageBox.Show(String.Format(DatabaseResources.ValueClocksWereImportedText,
                                    Clocks.Count),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End If
            ' Load and import ClockAssignmentSets:
            Dim ClockSets As List(Of ClockAssignmentSet) = Await Source.ReadClockAssignmentsAsync(StationInfo.FamilyStationId, Clocks, Nothing)
            ' Assignment sets are read even when no clocks came back, since the clock list is
            ' passed to the reader as it stands; the import only stops here when both lists are
            ' empty.
            If HasItems(Clocks) = False AndAlso HasItems(ClockSets) = False Then
                MessageBox.Show(DatabaseResources.ThereAreNoClocksOrClockAssignmentSetsInThisIxdeLinDatabaseText,
                      AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                Exit Sub
            End If
            If HasItems(ClockSets) Then
                Dim Problems As New List(Of String)
                For Each ClockSet As ClockAssignmentSet In ClockSets
                    ' Sets get the same "NM: " prefix as clocks, applied before the write so
                    ' failures are reported under the new name.
                    ClockSet.SetName = "NM: " & ClockSet.SetName
                    ' The awaited write's Result flag decides whether the set name joins the
                    ' problem list; later sets are still attempted.
                    If (Await MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(ClockSet, WriteFlags.None)).Result = False Then Problems.Add(ClockSet.SetName)
                Next
                If Problems.Any = True Then
                    ' Same threshold as for clocks: 10 or fewer failed sets are named, more are
                    ' reported as a count against the number of sets read.
                    If Problems.Count <= 10 Then
                        MessageBox.Show(String.Format(DatabaseResources.FollowingClockAssignmentSetsDidNotImportValuesText,
                                    vbLf, Join(Problems.ToArray, vbLf)),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Else
                        MessageBox.Show(String.Format(DatabaseResources.ValueOfCountClockAssignmentSetsDidNotImportText,
                                    Problems.Count, ClockSets.Count),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If
                Else
                    MessageBox.Show(String.Format(DatabaseResources.ValueClockAssignmentSetsWereImportedText,
                                    ClockSets.Count),
                                    AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Make the selected item flagged as the IsDefault item. If the item is already the default item then nothing happens.
    ''' </summary>
    Private Async Sub IsDefaultCheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Dim cb As CheckBox = TryCast(sender, CheckBox)
        ' Only a CheckBox sender is handled; the element comes from its DataContext, and an item
        ' already marked default needs no change.
        If cb Is Nothing Then Exit Sub
        Dim Item As GaldeLio.MyriadDatabaseCore6.Schedule.IScheduleElement = TryCast(cb?.DataContext, GaldeLio.MyriadDatabaseCore6.Schedule.IScheduleElement)
        If Item Is Nothing OrElse Item.IsDefault Then Exit Sub
        ' Unchecking is ignored because one item must stay default; the checkbox acts as a
        ' single-selection marker.
        If Not cb.IsChecked.GetValueOrDefault() Then
            ' Cannot change to non-default item, single selection list requires one item to remain checked.
            Exit Sub
        End If
        ' The question defaults to No; answering No refreshes the checkbox from its binding so it
        ' shows the item's unchanged, non-default state again.
        If MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToMakeThisTheDefaultValueQuestionText, Me.ScheduleElementType), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            cb.GetBindingExpression(ToggleButton.IsCheckedProperty).UpdateTarget()
            Exit Sub
        End If
        Dim Success As Boolean
        ' Only station rules and clock assignment sets can be made default here; other element
        ' types leave storage and items untouched.
        Select Case Me.ScheduleElementType
            Case ScheduleElementTypeEnum.StationRules
                ' The default is set for the individual StationId, while the import and reload
                ' work on FamilyStationId.
                Success = Await _MyriadDatabase.ScheduleStorage.SetStationRulesAsDefaultAsync(_StationInfo.StationId, Item.ElementReference, True)
            Case ScheduleElementTypeEnum.ClockAssignmentSets
                Success = Await _MyriadDatabase.ScheduleStorage.SetClockAssignmentSetAsDefaultAsync(_StationInfo.StationId, Item.ElementReference, True)
            Case Else
                Exit Sub
        End Select
        ' If storage reports failure the in-memory flags are left as they were.
        If Success = False Then Exit Sub
        Item.IsDefault = True
        ' Every item in AllItems is reset so only the clicked item, compared by reference, stays
        ' default; with three items, the previous default becomes False and the clicked one True.
        For Each BackgroundItem As GaldeLio.MyriadDatabaseCore6.Schedule.IScheduleElement In Me.AllItems
            BackgroundItem.IsDefault = (BackgroundItem Is Item)
        Next
    End Sub

    ''' <summary>
    ''' Reload all items. Do not do this unless it's necessary, it's best to apply changes to the observable collection.
    ''' </summary>
    Private Async Sub RefreshItemsAsync()
        ' Reads elements of the window's current type for the family station, passing through the
        ' ShowDeletedItems setting and the directory database.
        Dim Items As List(Of GaldeLio.MyriadDatabaseCore6.Schedule.IScheduleElement) = Await _MyriadDatabase.ScheduleStorage.ReadScheduleElementsAsync(ScheduleElementType, _StationInfo.FamilyStationId, ShowDeletedItems, _DirectoryDatabase, False)
        ' A Nothing result keeps the existing list and logs nothing; otherwise a new collection
        ' replaces AllItems, so anything holding the old collection instance no longer sees
        ' changes.
        If Items IsNot Nothing Then
            Me.AllItems = New ObservableCollection(Of GaldeLio.MyriadDatabaseCore6.Schedule.IScheduleElement)(Items)
            ' Each successful reload is tracked with the element type as its only property.
            _WindowWatcher.TrackEvent("RefreshItems", GaldeLio.Common6.Metrics.GetPropertiesFromPairsArray({"ElementType", Me.ScheduleElementType.ToString}), Nothing)
        End If
    End Sub

End Class
End Namespace
