' Backs the media editor window's report menu, a few field-clearing buttons, the command-script
' warning and the Ctrl+Insert shortcut. Each report exposes a Prism DelegateCommand property whose
' can-execute check needs a loaded media item with a positive MediaId. The scheduled and tested
' reports first resolve one playout station and its shared log, then ask for a date range before
' opening a report window. Report windows returned by the database UI get the application
' callback's open-item delegate so their rows can open items. The command-text handler and
' ExternalOpenCommandWarning work together to flag script lines that call External.Open.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.SelectDateTimeWindow
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadDatabaseCore6.UI.SelectStationWindow
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements IJogable, INotifyPropertyChanged

#Region "Shortcut keys"

    Private Sub SmoothEditWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' This matches only when Control is the sole modifier, so Ctrl+Shift+Insert does not
        ' trigger it. The key is marked handled so the focused control does not also act on it;
        ' the editor starts only when its command can run.
        If e.Key = Key.Insert AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
            e.Handled = True
            If ExternalEditorCommand.CanExecute() Then ExternalEditorCommand.Execute()
        End If
    End Sub

#End Region

#Region "Menus"

#Region "Reports"

    ''' <summary>
    ''' Returns the stored command; its execute and can-execute methods are the private members that
    ''' follow it.
    ''' </summary>
    Public ReadOnly Property RunMediaUsedByReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunMediaUsedByReportCommand
        End Get
    End Property
    ''' <summary>
    ''' Zero or negative ids disable the command, as does having no media item loaded.
    ''' </summary>
    Private Function CanRunMediaUsedByReport() As Boolean
        If (MediaItem Is Nothing) Then
            Return False
        End If

        Return MediaItem.MediaId > 0
    End Function
    Private Sub RunMediaUsedByReport()
        MetricsWatcher.TrackEvent("RunMediaUsedByReport")
        ' The Using block restores the cursor even when building the report throws, and the Catch
        ' then reports the error.
        Using New WaitCursor
            Try
                Dim reportWindow = MyriadDatabaseCore6.UI.Reports.Media.RunMediaUsedByReportReport(Me, MyriadDatabase.Media, MediaItem.MediaId, False)

                ' A Nothing result skips the hookup; a missing callback leaves the delegate as
                ' Nothing.
                If reportWindow IsNot Nothing Then
                    reportWindow.OpenReportItemDelegate = _AppCallback?.OpenReportItemDelegate
                End If
            Catch ex As Exception
                ReportError(PlayoutStringResources.DisplayingTheMediaUsedByErrorText, ex, False, False)
            End Try
        End Using
    End Sub

    Public ReadOnly Property RunScheduledLogMediaItemReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunScheduledLogMediaItemReportCommand
        End Get
    End Property
    Private Function CanRunScheduledLogMediaItem() As Boolean
        If (MediaItem Is Nothing) Then
            Return False
        End If

        Return MediaItem.MediaId > 0
    End Function
    Private Sub RunScheduledLogMediaItem()
        MetricsWatcher.TrackEvent("RunScheduledLogMediaItem")

        Dim selectedStationId As Integer = -1

        ' With exactly one enabled playout station it is used without asking; zero or several
        ' stations show the picker instead.
        Dim stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.Playout, False)
        If stations.Count = 1 Then
            If selectedStationId < 0 Then
                selectedStationId = stations.FirstOrDefault.StationId
            End If
        Else
            selectedStationId = SelectStationWindow.Show(Me,
                                 _MyriadDatabase,
                                 StationInfo.StationTypeEnum.Playout,
                                 New SelectStationParams With {.ShowChildStations = False,
                                                  .ShowOnAirInformation = False})
        End If
        ' A negative id from the picker, or the initial -1, ends the command before any log is
        ' loaded.
        If selectedStationId < 0 Then
            Exit Sub
        End If

        Dim Log = _MyriadDatabase.GetSharedPlayoutLog(selectedStationId, False)
        If Log Is Nothing Then
            Exit Sub
        End If

        ' Defaults to a 15-day window in local time. For example, if today is the 10th, the range
        ' runs from the 3rd at 00:00:00 to the 17th at 23:59:59. The dialog can change both values
        ' by reference.
        Dim StartDateUtc As DateTime = DateTime.Now.Date.AddDays(-7)
        Dim EndDateUtc As DateTime = DateTime.Now.Date.AddDays(8).AddSeconds(-1)

        If Not Common6.UI.SelectDateTimeRangeWindow.Show(Me,
                                       StartDateUtc,
                                       EndDateUtc,
                                       PlayoutStringResources.WhatDateRangeLookForThisItemBeingScheduledPromptText,
                                       Nothing,
                                       New SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}) Then
            Exit Sub
        End If

        Using New WaitCursor
            Try
                ' Both range ends are converted from local to universal time only here, after the
                ' user has confirmed them.
                Dim reportWindow = ScheduledLog.RunScheduledMediaItemReport(
                    Me,
                    MyriadDatabase,
                    Log,
                    MediaItem.MediaId,
                    StartDateUtc.ToUniversalTime,
                    EndDateUtc.ToUniversalTime,
                    False)

                If reportWindow IsNot Nothing Then
                    reportWindow.OpenReportItemDelegate = _AppCallback?.OpenReportItemDelegate
                End If
            Catch ex As Exception
                ReportError(DatabaseResources.DisplayingTheScheduledMediaItemReportText, ex, False, False)
            End Try
        End Using
    End Sub

    Public ReadOnly Property RunUserHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunUserHistoryReportCommand
        End Get
    End Property
    Public ReadOnly Property RunUserLegacyHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunUserLegacyHistoryReportCommand
        End Get
    End Property
    ''' <summary>
    ''' A user with a permission set lacking CanViewUserHistory is refused. A missing user or
    ''' missing permission set skips this check, and only the media item test applies.
    ''' </summary>
    Private Function CanRunUserHistoryReport() As Boolean
        If CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not CurrentUser.DirectoryPermissions.CanViewUserHistory Then
            Return False
        End If

        If _MediaItem Is Nothing Then
            Return False
        End If
        Return _MediaItem.MediaId > 0
    End Function
    Public ReadOnly Property RunItemHistoryReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunItemHistoryReportCommand
        End Get
    End Property
    Private Function CanRunItemHistoryReport() As Boolean
        If (MediaItem Is Nothing) Then
            Return False
        End If
        Return MediaItem.MediaId > 0
    End Function
    Public ReadOnly Property RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
        Get
            Return _RunArtistHistoryReportCommand
        End Get
    End Property
    ''' <summary>
    ''' Always returns True, so the artist command is enabled whatever argument it receives.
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
        If (MediaItem Is Nothing) Then
            Return False
        End If
        Return MediaItem.MediaId > 0
    End Function
    ''' <summary>
    ''' Opens a non-modal play-log search owned by this window. The search starts at local midnight
    ''' six days ago, converted to UTC, and has no end set here. Setting start and end media ids to
    ''' the same value limits the results to this one item.
    ''' </summary>
    Private Sub DisplayPlayLogsReport()
        MetricsWatcher.TrackEvent("DisplayPlayLogsReport")

        Dim w As New PlayLogsReportWindow(MyriadDatabase) With {.Owner = Me}
        HelperWpf.CenterOverElement(w, Me)
        w.ViewModel.SearchParams.StartDateTimeUtc = DateTime.Now.Date.AddDays(-6).ToUniversalTime
        w.ViewModel.SearchParams.UseMediaIdRange = True
        w.ViewModel.SearchParams.StartMediaId = MediaItem.MediaId
        w.ViewModel.SearchParams.EndMediaId = MediaItem.MediaId

        w.Show()
    End Sub
    Public ReadOnly Property RunTestedLogItemsReportCommand As Prism.Commands.DelegateCommand
        Get
            Return _RunTestedLogItemsReportCommand
        End Get
    End Property
    Private Function CanExecuteRunTestedLogItemsReport() As Boolean
        If (MediaItem Is Nothing) Then
            Return False
        End If
        Return MediaItem.MediaId > 0
    End Function
    Private Sub RunTestedLogItemsReport()
        MetricsWatcher.TrackEvent("RunTestedLogItemsReport")

        Dim selectedStationId As Integer = -1

        ' Uses the same station resolution as the scheduled-log report: one station is taken
        ' directly, and any other count shows the picker.
        Dim stations = _MyriadDatabase.GetEnabledStationsByType(StationInfo.StationTypeEnum.Playout, False)
        If stations.Count = 1 Then
            If selectedStationId < 0 Then
                selectedStationId = stations.FirstOrDefault.StationId
            End If
        Else
            selectedStationId = SelectStationWindow.Show(Me,
                                     _MyriadDatabase,
                                     StationInfo.StationTypeEnum.Playout,
                                     New SelectStationParams With {.ShowChildStations = False,
                                                      .ShowOnAirInformation = False})
        End If
        If selectedStationId < 0 Then
            Exit Sub
        End If

        Dim Log = _MyriadDatabase.GetSharedPlayoutLog(selectedStationId, False)

        If Log Is Nothing Then
            Exit Sub
        End If

        ' The report needs tested-item history kept by the station's scheduling settings; without
        ' it the user is warned and nothing opens.
        If Not Log.StationSettings.Scheduling.KeepTestedItemsList Then
            MessageBox.Show(DatabaseResources.ToSeeListOfItemsThatWereConsideredNeedToTurnOneKeepAListRejectedForEachPositionText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' Defaults to today only, from 00:00:00 to 23:59:59 local time. Unlike the scheduled-log
        ' report, these values are passed to the report as chosen, without conversion, and no wait
        ' cursor is shown.
        Dim StartDateUtc As DateTime = DateTime.Now.Date
        Dim EndDateUtc As DateTime = DateTime.Now.Date.AddDays(1).AddSeconds(-1)
        If Not Common6.UI.SelectDateTimeRangeWindow.Show(Me,
                                       StartDateUtc,
                                       EndDateUtc,
                                       PlayoutStringResources.WhatDateRangeCheckForTestedRejectedInfoPromptText,
                                       Nothing,
                                       New SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}) Then
            Exit Sub
        End If
        Try
            Dim reportWindow = MyriadDatabaseCore6.UI.Reports.Scheduling.RunMediaItemTestedReport(Me, MyriadDatabase, Log, MediaItem, StartDateUtc, EndDateUtc, False)

            If reportWindow IsNot Nothing Then
                reportWindow.OpenReportItemDelegate = _AppCallback?.OpenReportItemDelegate
            End If
        Catch ex As Exception
            ReportError(PlayoutStringResources.DisplayingTheScheduleDiscrepancyReportErrorText, ex, False, False)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Each clear button does nothing when no media item is loaded.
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

#Region "Command text"

    ''' <summary>
    ''' Re-evaluates the warning on every edit. Blank or whitespace text clears it.
    ''' </summary>
    Private Sub CommandTextBox_TextChanged(sender As Object, e As Controls.TextChangedEventArgs) Handles CommandTextBox.TextChanged
        Dim Commands = CommandTextBox.Text

        If String.IsNullOrWhiteSpace(Commands) Then
            ExternalOpenCommandWarning = False
            Exit Sub
        End If

        ' Splits only on the platform newline sequence.
        Dim lines = Commands.Split({Environment.NewLine}, StringSplitOptions.None)
        ' Lines whose trimmed text starts with REM in any case are skipped as remarks. Any other
        ' line containing External.Open, case-insensitively, raises the warning: "REM
        ' External.Open x" does not, while "  external.open foo" does.
        ExternalOpenCommandWarning = lines.Any(Function(t) Not t.Trim.StartsWith("REM", StringComparison.InvariantCultureIgnoreCase) AndAlso
                                               t.IndexOf("External.Open", StringComparison.InvariantCultureIgnoreCase) >= 0)
    End Sub

    ''' <summary>
    ''' The getter is suppressed to False whenever external commands are enabled in the database
    ''' settings, yet the setter still keeps the raw flag. Turning that setting off later therefore
    ''' shows the last computed value.
    ''' </summary>
    Public Property ExternalOpenCommandWarning As Boolean
        Get
            If MyriadDatabase?.DatabaseSettings?.Commands?.ExternalCommandsEnabled = True Then
                Return False
            End If
            Return _ExternalOpenCommandWarning
        End Get
        Set(value As Boolean)
            ' Compares against the stored field, not the getter, so change notification fires only
            ' when the raw flag actually changes.
            If _ExternalOpenCommandWarning.Equals(value) Then Exit Property
            _ExternalOpenCommandWarning = value
            NotifyPropertyChanged()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Edits from the advert line control mark the view model as edited, except while it is
    ''' loading, so populating the control does not count as a user change.
    ''' </summary>
    Private Sub AdvertLineControl_Edited(sender As Object, e As System.EventArgs)
        If ViewModel IsNot Nothing AndAlso Not ViewModel.IsLoading Then
            ViewModel.IsEdited = True
        End If
    End Sub

    ''' <summary>
    ''' Ignores all changes while the view model is loading.
    ''' </summary>
    Private Sub _ViewModel_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        If ViewModel.IsLoading Then Exit Sub
        Select Case e.PropertyName
            Case Is = "SchedulingInhibited"
                ' A change to SchedulingInhibited recomputes whether the item type may be changed.
                ViewModel.SetCanChangeItemType()
            Case Is = "ContentTypeIsFullyEditableAudio"
                ' The full-edit command's enabled state depends on this property, so the command
                ' is asked to re-query its can-execute check.
                OpenFullEditCommand.RaiseCanExecuteChanged()
        End Select
    End Sub

End Class
