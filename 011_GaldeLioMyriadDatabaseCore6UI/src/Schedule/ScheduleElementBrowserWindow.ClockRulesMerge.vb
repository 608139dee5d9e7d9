' Imports a chosen clock rules set from an AutoTrack database into the selected station's existing
' rules. The station rules are read first. The user then picks an AutoTrack database, which must
' yield database descriptions, and picks one of its clock rule sets by reference and confirms. The
' full set is loaded, merged into the in-memory station rules and written back before the list is
' refreshed. Any cancel or empty result exits early.
#Region " Imports "

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

#End Region 'Imports

Namespace Schedule
  Partial Public Class ScheduleElementBrowserWindow
    Inherits Window

    Private Async Sub ExecuteMergeClockRulesFromAutoTrackAsync()
      Const DebugThis As Boolean = True
      BRDebug.EnterMethod2(DebugThis)

      'Get the station Rules object...
      Dim TheStationRules As StationRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(SelectedItem.ElementReference, False)
      ' A missing rules object means the selected item has no readable station rules, so the user
      ' is asked to refresh rather than merge into nothing.
      If TheStationRules Is Nothing Then
        MessageBox.Show(
          String.Format(RuleResources.SelectedStationRulesValueCannotBeFoundPleaseRefreshDisplayTryAgainText, SelectedItem.ElementName),
          BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        BRDebug.ExitMethod(DebugThis, "user cancelled")
        Exit Sub
      End If

      ' The dialog returns the chosen database name, and a blank or null return is treated as the
      ' user backing out.
      Dim SelectedAutoTrackDBFile As String = SelectDatabaseWindow.Show(Me,
        _MyriadDatabase.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.AutoTrack,
        RuleResources.ImportClockRulesFromAnAutotrackDatabaseIntoExistingStationRulesText,
        New SelectDatabaseParams With {.AllowEditing = False})

      If String.IsNullOrWhiteSpace(SelectedAutoTrackDBFile) Then
        BRDebug.ExitMethod(DebugThis, "No DB Selected")
        Exit Sub
      End If

      ' Declared outside the Try so both the Catch and Finally blocks can release the cursor
      ' whichever path ends the method.
      Dim LocalWaitCursor As WaitCursor = Nothing
      Try

        ' Declared outside the Using block because the reference is still needed after the
        ' connection is closed, when the full set is loaded.
        Dim ChosenClockRulesReference As String

        'Now read the clock rules set from autotrack
        Using SelectedAutoTrackConnection As SqlClient.SqlConnection = Await _MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(SelectedAutoTrackDBFile, False)
          ' This connection is used only to check the database; an empty or missing description
          ' list means it cannot be imported from.
          Dim SelectedAutoTrackDBInfo As List(Of DatabaseDescription) = Await Databases.ReadDatabaseDescriptionsAsync(SelectedAutoTrackConnection)
          If SelectedAutoTrackDBInfo Is Nothing OrElse SelectedAutoTrackDBInfo.Count = 0 Then
            MessageBox.Show(
              String.Format(DatabaseResources.DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText, SelectedAutoTrackDBFile),
              BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            BRDebug.ExitMethod(DebugThis, "No DBInfo")
            Exit Sub
          End If

          'Get the autotrack names/refs
          Dim ATClockRuleNames As ObjectResult(Of Dictionary(Of String, String)) = Await LegacyMyriad4.MyriadAutoTrack4.ReadClockRulesNamesAsync(
            _MyriadDatabase.FileLocations.SqlConnectionSettings, SelectedAutoTrackDBFile)
          ' The null-conditional covers both a missing ObjectResult and a missing Result, which
          ' exit without a message.
          If ATClockRuleNames?.Result Is Nothing Then
            BRDebug.ExitMethod(DebugThis, "No DBInfo")
            Exit Sub
          End If
          If ATClockRuleNames.Result.Count = 0 Then
            MessageBox.Show(
              DatabaseResources.ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText,
              BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            BRDebug.ExitMethod(DebugThis, "No Clock Rules found")
            Exit Sub
          End If

          'Loop through and add them to the dictionary
          Dim AdditionalReferenceDictionary As New Dictionary(Of String, Object)
          ' The clock rule names are keyed by reference, and they are copied into an Object-valued
          ' dictionary, which is the form passed to the selection window.
          For Each KVP As KeyValuePair(Of String, String) In ATClockRuleNames.Result
            AdditionalReferenceDictionary(KVP.Key) = KVP.Value
          Next

          'Ask the user to select which clock rules they want
          ChosenClockRulesReference = MyriadMediaEngineCore6.UI.SelectItemWindow.Show(Me, AdditionalReferenceDictionary)
          If ChosenClockRulesReference Is Nothing Then
            BRDebug.ExitMethod(DebugThis, "user cancelled")
            Exit Sub
          End If

          ' The returned reference is looked up again in the next step to show its name, so an
          ' unknown key exits here rather than throwing.
          If Not AdditionalReferenceDictionary.ContainsKey(ChosenClockRulesReference) Then
            BRDebug.ExitMethod(DebugThis, "Cannot re-find Clock Rules Reference")
            Exit Sub
          End If
          ' The default result is No, so only an explicit Yes goes on to the load.
          If MessageBox.Show(
            String.Format(DatabaseResources.AreYouSureYouWantToImportWeightingsEtcFromValueText, AdditionalReferenceDictionary(ChosenClockRulesReference)),
            BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            BRDebug.ExitMethod(DebugThis, "user cancelled")
            Exit Sub
          End If
        End Using

        'OK, go time.  Now load all the data
        LocalWaitCursor = New WaitCursor

        ' The set is read by database name and reference through the shared connection settings,
        ' not through the connection closed above.
        Dim ATClockRulesSet As LegacyMyriad4.MyriadAutoTrack4.ClockRulesSet =
          Await LegacyMyriad4.MyriadAutoTrack4.ReadClockRulesSetFromAutoTrackAsync(
            _MyriadDatabase, _MyriadDatabase.FileLocations.SqlConnectionSettings, SelectedAutoTrackDBFile, ChosenClockRulesReference)
        If ATClockRulesSet Is Nothing Then
          BRDebug.ExitMethod(DebugThis, "failed")
          Exit Sub
        End If

        'OK.  Now merge them
        LegacyMyriad4.MyriadAutoTrack4.MergeClockRulesIntoStationRules(ATClockRulesSet, TheStationRules, _SchedulePlusFeaturesEnabled)

        'Now save the StationRules
        Dim TheResult = _MyriadDatabase.ScheduleStorage.WriteStationRules(TheStationRules)
        ' If TheResult is Nothing, the comparison gives Nothing, which the If treats as not
        ' failed. Only an explicit False shows the failure message.
        If TheResult?.Result = False Then
          MessageBox.Show(String.Format("{0}", TheResult.FailOrExceptionMessage),
                          BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
          BRDebug.ExitMethod(DebugThis, "Failed to write station Rules to DB")
          Exit Sub
        End If

        ' Reloads the displayed items so the merged rules are shown.
        RefreshItemsAsync()

        ' The cursor is released and cleared before the success message, so it is not shown over
        ' the dialog and the Finally block finds Nothing.
        LocalWaitCursor.Dispose()
        LocalWaitCursor = Nothing

        MessageBox.Show(
          String.Format(RuleResources.AllValidClockRuleInformationHasBeenSuccessfullyImportedIntoValueStationRulesText, SelectedItem.ElementReference),
          BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        BRDebug.ExitMethod(DebugThis, "Success")
        Exit Sub

      Catch ex As Exception
        If LocalWaitCursor IsNot Nothing Then
          LocalWaitCursor.Dispose()
        End If

        ' Any exception from reading, merging or writing ends up here after the cursor has been
        ' released.
        BRDebug.ReportError(DatabaseResources.ReadingBasicInformationFromSelectedDatabaseText, ex)
        BRDebug.ExitMethod2(DebugThis)

      Finally
        ' This also covers the early exits after the cursor is created, such as a failed load or a
        ' failed write.
        If LocalWaitCursor IsNot Nothing Then
          LocalWaitCursor.Dispose()
        End If
      End Try

    End Sub

  End Class 'ScheduleElementBrowserWindow

End Namespace 'GaldeLio.MyriadDatabaseCore6.UI.Schedule
