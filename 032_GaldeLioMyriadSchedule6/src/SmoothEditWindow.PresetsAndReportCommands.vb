' Handles the hour-restriction presets, the report commands, command-text editing and several
' small event handlers for the media item edit window. A preset stores a station's day/hour
' restrictions as a JSON list of DayHourRestriction in PresetSettings. Saving serializes the
' selected station's restrictions, and applying copies the parsed values onto matching days of a
' given station item. Delete and save both persist through Presets and then repeat the change in
' HourRestrictionsPresets and the current selection. Each report command is a Prism
' DelegateCommand read from a backing field, and most of their CanExecute checks require a
' MediaItem with a positive MediaId.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.Common6.UI
Imports System.ComponentModel
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.Common6.Metrics
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.Adverts

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region " Bindings "

    ''' <summary>
    ''' Parses the selected preset and copies each day's value onto the station item, but only for
    ''' DayOfWeek keys already in its dictionary, so missing days are skipped rather than added.
    ''' IsEdited is set once the list parses, even if no day matched. Any exception is swallowed,
    ''' and days copied before the failure stay changed.
    ''' </summary>
    Private Sub ExecuteApplyHourRestrictionsPreset(stationItem As MediaItemPerStationDetails)
        If SelectedHourRestrictionPreset IsNot Nothing Then
            Try
                Dim listHourRestrictions As List(Of DayHourRestriction) = JsonConvert.DeserializeObject(Of List(Of DayHourRestriction))(SelectedHourRestrictionPreset.PresetSettings)
                If listHourRestrictions IsNot Nothing Then
                    For Each hourRestriction As DayHourRestriction In listHourRestrictions
                        If stationItem.MediaItemScheduling.DayHourRestrictions.ContainsKey(hourRestriction.DayOfWeek) Then
                            stationItem.MediaItemScheduling.DayHourRestrictions(hourRestriction.DayOfWeek).SetDayHourRestrictionValue(hourRestriction.GetDayHourRestrictionValue)
                        End If
                    Next
                    Me.IsEdited = True
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public ReadOnly Property DeleteHourRestrictionsPresetCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteHourRestrictionsPresetCommand
        End Get
    End Property

    ''' <summary>
    ''' CanExecute for the delete command, so deleting is disabled until a preset is selected.
    ''' </summary>
    Private Function CanExecuteDeleteHourRestrictionsPreset() As Boolean
        Return Me.SelectedHourRestrictionPreset IsNot Nothing
    End Function

    Private Sub ExecuteDeleteHourRestrictionsPreset()
        ' The dialog defaults to No, and any answer other than No goes ahead with the delete.
        If SelectedHourRestrictionPreset IsNot Nothing AndAlso MessageBox.Show(String.Format("Are you sure you want to delete the Preset '{0}'?", SelectedHourRestrictionPreset.PresetName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) <> MessageBoxResult.No Then
            ' The null-conditional turns a Nothing return from DeletePreset into a null result,
            ' which is treated as a failed delete.
            Dim result As Boolean? = Presets.DeletePreset(Me.MyriadDatabase, Presets.PresetTypeEnum.HourRestrictions, Me.SelectedHourRestrictionPreset.PresetName)?.Result
            If result IsNot Nothing AndAlso result Then
                ' The index is taken before removal so the preset that slides into that slot
                ' becomes selected, e.g. deleting index 2 of 5 selects what was index 3. Deleting
                ' the last entry makes the lookup throw, and the exception is swallowed with the
                ' selection left as it was.
                Dim indexCurrentPresetFound As Integer = HourRestrictionsPresets.IndexOf(Me.SelectedHourRestrictionPreset)
                Me.HourRestrictionsPresets.Remove(SelectedHourRestrictionPreset)
                Try
                    Me.SelectedHourRestrictionPreset = Me.HourRestrictionsPresets(indexCurrentPresetFound)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Public ReadOnly Property SaveHourRestrictionsPresetCommand As Prism.Commands.DelegateCommand
        Get
            Return _SaveHourRestrictionsPresetCommand
        End Get
    End Property

    ''' <summary>
    ''' Prompts for a name of up to 250 characters with no commas, then saves the current
    ''' restrictions under it, replacing a same-named preset only if the user confirms.
    ''' </summary>
    Private Sub ExecuteSaveHourRestrictionsPreset()
        Dim presetName As String = ""
        If GoodInputbox.Show(Me, "What do you want to call this Hour Restrictions Preset?", presetName, "", "Save Preset", New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.IcAllCharsExceptComma, 250)) Then
            presetName = presetName.Trim
            If String.IsNullOrWhiteSpace(presetName) Then
                MessageBox.Show("You must enter a valid name for the new Preset", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            ' Serializes the view model's selected station, not a station item passed in the way
            ' apply receives one, so presets are always captured from the currently selected
            ' station.
            Dim presetItem As New PresetItem With {
                .PresetName = presetName,
                .PresetSettings = JsonConvert.SerializeObject(ViewModel.SelectedStation.MediaItemScheduling.DayHourRestrictions.Values.ToList())
            }

            ' Names are matched ignoring case, so "Weekend" and "weekend" count as the same
            ' preset.
            Dim existingPreset As PresetItem = HourRestrictionsPresets.
                Where(Function(p) p.PresetName.Equals(presetName, StringComparison.InvariantCultureIgnoreCase)).
                FirstOrDefault()
            If existingPreset IsNot Nothing Then
                If MessageBox.Show(String.Format("There is already a Preset called '{0}', do you want to replace it?", presetName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) <> MessageBoxResult.No Then
                    ' The old entry leaves the list before the save, so a successful save ends
                    ' with a single entry of that name.
                    HourRestrictionsPresets.Remove(existingPreset)
                Else
                    Return
                End If
            End If

            Dim result As Boolean? = Presets.SavePreset(Me.MyriadDatabase, Presets.PresetTypeEnum.HourRestrictions, presetItem)?.Result
            ' A null or false result leaves the list and the selection untouched.
            If result IsNot Nothing AndAlso result Then
                HourRestrictionsPresets.Add(presetItem)
                Me.SelectedHourRestrictionPreset = presetItem
            End If
        End If

    End Sub
#End Region

    Private Sub ShowKeyboardShortcuts()
        Dim sb As New StringBuilder("The following keyboard shortcuts are available:")
        MessageBox.Show(sb.ToString, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Public Sub ProcessButton(buttonKey As String) Implements IJogable.ProcessButton
    End Sub

    ''' <summary>
    ''' Lets the user type free text in an editor, then URL-encodes it for insertion into the
    ''' command text.
    ''' </summary>
    Private Sub InsertEncodedCommandStringButton_Click(sender As Object, e As RoutedEventArgs) Handles InsertEncodedCommandStringButton.Click
        Dim commandString As String = ""
        Dim etw As New EditTextWindow With {
            .Owner = Me
        }
        Try
            ' In legacy format the current selection is URL-decoded and preloaded so existing
            ' encoded text can be edited. A decoding error is swallowed and the editor opens
            ' empty.
            If UseLegacyCommandFormat Then
                Dim currentSelectedText As String = WebUtility.UrlDecode(CommandTextBox.SelectedText)
                If currentSelectedText > "" Then
                    etw.TextString = currentSelectedText
                End If
            End If
        Catch ex As Exception

        End Try
        If etw.ShowDialog Then
            commandString = etw.TextString
            If commandString > "" Then
                ' UrlEncode turns spaces into '+', and the next line turns them back into spaces
                ' to keep them readable, e.g. "a b&c" becomes "a+b%26c" and then "a b%26c".
                commandString = WebUtility.UrlEncode(commandString)
                commandString = commandString.Replace("+", " ")
                ' Legacy format overwrites the selected text in place, and otherwise the encoded
                ' string goes through AddStringToCommandText.
                If UseLegacyCommandFormat Then
                    CommandTextBox.SelectedText = If(commandString, "")
                Else
                    AddStringToCommandText(If(commandString, ""))
                End If
            End If
        End If
        etw = Nothing
    End Sub

    Private Sub CommandStringHelpButton_Click(sender As Object, e As RoutedEventArgs) Handles CommandStringHelpButton.Click
        My.Application.DisplayAvailableMacroCommands()
    End Sub

    Private Sub SmoothEditWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' Only plain Ctrl+Insert triggers this, since any extra modifier such as Shift makes the
        ' equality fail. Handled is set so the focused control does not also act on the key.
        If e.Key = Key.Insert AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
            e.Handled = True
            Me.ExternalEditorCommand.Execute()
        End If
    End Sub

#Region " Reports "
    Public ReadOnly Property RunUserHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunUserHistoryReportCommand
        End Get
    End Property

    ''' <summary>
    ''' When permissions are loaded and deny user history, the command is disabled. Null permissions
    ''' skip this check and fall through to the MediaId test.
    ''' </summary>
    Private Function CanRunUserHistoryReport() As Boolean
        If CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not CurrentUser.DirectoryPermissions.CanViewUserHistory Then Return False
        If MediaItem Is Nothing Then Return False
        Return MediaItem.MediaId > 0
    End Function

    Public ReadOnly Property RunItemHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunItemHistoryReportCommand
        End Get
    End Property

    Private Function CanRunItemHistoryReport() As Boolean
        If MediaItem Is Nothing Then Return False
        Return MediaItem.MediaId > 0
    End Function

    Public ReadOnly Property RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
        Get
            Return _RunArtistHistoryReportCommand
        End Get
    End Property

    ''' <summary>
    ''' The artist report is always enabled, whatever argument it gets.
    ''' </summary>
    Private Function CanRunArtistHistoryReport(artist As ArtistInfo) As Boolean
        Return True
    End Function

    Public ReadOnly Property DisplayPlayLogsReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _DisplayPlayLogsReportCommand
        End Get
    End Property

    Private Function CanDisplayPlayLogsReport() As Boolean
        If MediaItem Is Nothing Then Return False
        Return MediaItem.MediaId > 0
    End Function

    ''' <summary>
    ''' Opens a non-modal play log window filtered to this one item by a media ID range whose start
    ''' and end are both its MediaId.
    ''' </summary>
    Private Sub DisplayPlayLogsReport()
        MetricsWatcher.TrackEvent("DisplayPlayLogsReport")

        Dim pclw As New PlayLogsReportWindow(MyriadDatabase) With {
            .Owner = Me
        }
        CenterOverElement(pclw, Me)
        ' Local midnight six days ago, converted to UTC, so the search starts seven calendar days
        ' back counting today. The end of the range is not set here.
        pclw.ViewModel.SearchParams.StartDateTimeUtc = Date.Now.Date.AddDays(-6).ToUniversalTime()
        pclw.ViewModel.SearchParams.UseMediaIdRange = True
        pclw.ViewModel.SearchParams.StartMediaId = MediaItem.MediaId
        pclw.ViewModel.SearchParams.EndMediaId = MediaItem.MediaId
        pclw.Show()
    End Sub

    Public ReadOnly Property RunTestedLogItemsReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunTestedLogItemsReportCommand
        End Get
    End Property

    Private Function CanExecuteRunTestedLogItemsReport() As Boolean
        If MediaItem Is Nothing Then Return False
        Return MediaItem.MediaId > 0
    End Function

    ''' <summary>
    ''' Picks a master station, checks that its log keeps tested items, asks for a date range, and
    ''' then runs the tested/rejected report for this item.
    ''' </summary>
    Private Sub RunTestedLogItemsReport()
        EnterMethod2(, "", "RunTestedLogItemsReport")
        MetricsWatcher.TrackEvent("RunTestedLogItemsReport")

        Dim selectedStationId As Integer = -1
        Dim stationsOnDB As List(Of StationInfo) = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.Master, False)
        ' With exactly one enabled master station it is used without prompting. Otherwise the user
        ' picks one, and a negative ID from the dialog skips the report.
        If stationsOnDB.Count = 1 Then
            If selectedStationId < 0 Then
                selectedStationId = stationsOnDB.FirstOrDefault.StationId
            End If
        Else
            selectedStationId = SelectStationWindow.Show(Me, _MyriadDatabase, StationInfo.StationTypeEnum.Master, New SelectStationWindow.SelectStationParams With {.ShowChildStations = False, .ShowOnAirInformation = False})
        End If
        If selectedStationId >= 0 Then
            Dim playoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(selectedStationId, False)
            If playoutLog IsNot Nothing Then
                ' The report relies on data that only exists when KeepTestedItemsList was on at
                ' scheduling time, so the user is told to enable it and reschedule.
                If Not playoutLog.StationSettings.Scheduling.KeepTestedItemsList Then
                    MessageBox.Show("To see a list of the items that were considered you need to turn on the 'Keep a list of each item tested but rejected for each position in the Scheduled Log...' setting on the Scheduler tab in Station Settings and then re-schedule", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    ' The default range is today from 00:00:00 to 23:59:59, and the dialog only
                    ' allows whole hours to be chosen.
                    Dim startDateTime As Date = Date.Now.Date
                    Dim endDateTime As Date = Date.Now.Date.AddDays(1).AddSeconds(-1)
                    If SelectDateTimeRangeWindow.Show(Me, startDateTime, endDateTime, "What date range do you want to check for tested/rejected information?", Nothing, New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}) Then
                        Try
                            SchedulingReports.RunMediaItemTestedReport(Me, MyriadDatabase, playoutLog, MediaItem, startDateTime, endDateTime, False)
                            ExitMethod2(, "Success", "RunTestedLogItemsReport")
                        Catch ex As Exception
                            ReportError("displaying the Schedule Discrepancy Report", ex, False)
                            ExitMethod2(, "Failed", "RunTestedLogItemsReport")
                        End Try
                    End If

                End If
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Each clear button sets its date to Nothing, and does nothing when no media item is loaded.
    ''' </summary>
    Private Sub ClearStartDateButton_Click(sender As Object, e As RoutedEventArgs) Handles ClearStartDateButton.Click
        If _MediaItem IsNot Nothing Then
            _MediaItem.StartDateTime = Nothing
        End If
    End Sub

    Private Sub ClearDeleteDateButton_Click(sender As Object, e As RoutedEventArgs) Handles ClearDeleteDateButton.Click
        If _MediaItem IsNot Nothing Then
            _MediaItem.DeleteDateTime = Nothing
        End If
    End Sub

    Private Sub ClearEndDateButton_Click(sender As Object, e As RoutedEventArgs) Handles ClearEndDateButton.Click
        If _MediaItem IsNot Nothing Then
            _MediaItem.EndDateTime = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Raises the warning when any line that does not start with REM (after trimming, any case)
    ''' contains External.Open, in any case. E.g. "REM External.Open x" gives false and "
    ''' external.open y" gives true.
    ''' </summary>
    Private Sub CommandTextBox_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles CommandTextBox.TextChanged
        Dim input As String = CommandTextBox.Text
        If String.IsNullOrWhiteSpace(input) Then
            Me.ExternalOpenCommandWarning = False
            Return
        End If
        Dim lines As String() = input.Split({Environment.NewLine}, StringSplitOptions.None)
        Me.ExternalOpenCommandWarning = lines.Any(Function(t) (Not t.Trim.StartsWith("REM", StringComparison.InvariantCultureIgnoreCase) AndAlso (t.IndexOf("External.Open", StringComparison.InvariantCultureIgnoreCase) >= 0)))
    End Sub

    Public Property ExternalOpenCommandWarning As Boolean
        Get
            ' When external commands are enabled the warning always reads False. A Nothing
            ' anywhere in the chain makes the comparison not True, so the stored value is
            ' returned.
            If MyriadDatabase?.DatabaseSettings?.Commands?.ExternalCommandsEnabled = True Then Return False
            Return _ExternalOpenCommandWarning
        End Get
        Set
            ' Notifies only on an actual change, so bindings are not refreshed on every keystroke.
            If Not _ExternalOpenCommandWarning.Equals(value) Then
                _ExternalOpenCommandWarning = value
                NotifyPropertyChanged("ExternalOpenCommandWarning")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Edits raised while the view model is loading are ignored, so filling the controls does not
    ''' mark the item as edited.
    ''' </summary>
    Private Sub AdvertLineControl_Edited(sender As Object, e As EventArgs)
        If Me.ViewModel IsNot Nothing AndAlso Me.ViewModel.IsLoading = False Then
            Me.ViewModel.IsEdited = True
        End If
    End Sub

    ''' <summary>
    ''' Outside loading, a change to SchedulingInhibited triggers a fresh check of whether the item
    ''' type can change.
    ''' </summary>
    Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        If Not Me.ViewModel.IsLoading Then
            Select Case e.PropertyName
                Case NameOf(Me.ViewModel.SchedulingInhibited)
                    SetCanChangeItemType()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' An advert may change type only when no station detail has any advert lines, and any other
    ''' item type can always change.
    ''' </summary>
    Private Sub SetCanChangeItemType()
        Dim canChange As Boolean = True
        If Me.MediaItem.ItemType = GaldeLio.MyriadCore6.MediaItemTypes.Advert Then
            canChange = Not Me.ViewModel.MediaItemPerStationDetails.Where(Function(mis) mis.AdvertLines IsNot Nothing AndAlso mis.AdvertLines.Count > 0).Any()
        End If
        CanChangeItemType = canChange
    End Sub

End Class
