' Lets the user fill empty hours of an open local log, either by scheduling the rest of a day or
' by importing one hour from a log file. FillHourRangeInLogAsync checks that a Myriad log is open.
' Where scheduling depends on clocks, it also checks that the station's family has clock
' assignments. It then raises ScheduleHours for the rest of the day, and the handler does the
' scheduling. ImportHourIntoLogAsync asks for a file, detects its type with ScheduledLogFile and
' asks only the time questions that type needs. It then calls MyriadLog.ImportLogSectionAsync
' behind a docked progress bar. Both methods default to the hour returned by
' GetFirstHourThatNeedsImporting.
Imports System.Dynamic
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Locations
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling
Imports Telerik.Windows.Controls.Navigation

Partial Public Class LogView
#Region "Import Methods"

    ''' <summary>
    ''' Async Sub, so a caller cannot await it; the method returns once it has raised ScheduleHours,
    ''' and the real scheduling happens in whoever handles that event.
    ''' </summary>
    Private Async Sub FillHourRangeInLogAsync()
        ' The guards run in order and each exits with its own debug message, so no event is raised
        ' for a remote view, a non-Myriad log or a missing database.
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")

        ' Do we have a Log open?
        If RemoteMode OrElse TypeOf _Log IsNot MyriadLog Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Cannot Schedule/Import hours in RemoteMode")
            Exit Sub
        End If
        If MyriadDatabase Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Cannot Schedule/Import hours, no Database object")
            Exit Sub
        End If
        If _Log Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Cannot Schedule/Import hours, no Log object")
            Exit Sub
        End If

        ' See if we have any clocks assigned for scheduling import
        Dim MyStation As StationInfo = Nothing
        ' TryGetValue leaves MyStation as Nothing when StationId is not in the dictionary, which
        ' the next test treats like a station without a parent.
        MyriadDatabase.Stations.TryGetValue(StationId, MyStation)
        ' The clock check only applies to a station with no parent (or an unknown one) when main
        ' log import is switched off or only used if available. For example, a parent station with
        ' import enabled at a priority other than UseIfAvailable skips the check and schedules
        ' straight away.
        If (MyStation Is Nothing OrElse MyStation.ParentStationId Is Nothing) AndAlso _
                (Not _Log.StationSettings.MainLogs.IsImportEnabled OrElse _
                 _Log.StationSettings.LogImport.Priority = StationSettings.LogImportPriorityEnum.UseIfAvailable) Then

            ' Uses the family station id when there is one, otherwise falls back to the view's own
            ' StationId, so stations in a family are checked against the family's clock
            ' assignments.
            Dim FamilyStationId As Integer = If(MyStation?.FamilyStationId, StationId)
            Dim clockAssignmentSet = Await MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(0, FamilyStationId, False)
            ' A missing set and an empty set are treated the same: with nothing to schedule from
            ' and import not preferred, the user is told to assign clocks or enable import.
            If clockAssignmentSet Is Nothing OrElse clockAssignmentSet.ClockAssignmentItems.Count = 0 Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanSchedule,
                                    ___BRGeneral.GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                ___BRDebug.ExitMethod2(DebugMode.Normal, "Log Import disabled, no Clock Assignments")
                Exit Sub
            End If
        End If

        ' Get the date range to schedule
        Dim StartDateUTC As DateTime = GetFirstHourThatNeedsImporting()
        ' The range always ends on the same calendar day as the start, e.g. a first empty hour at
        ' 14:00 gives 14:00 to 23:59:59, so at most the remainder of one day is scheduled.
        Dim EndDateUTC As DateTime = StartDateUTC.Date.Add(New TimeSpan(23, 59, 59))

        ' Pass this back to main app
        RaiseEvent ScheduleHours(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs(ScheduleLogViewModeEnum.Import, MyriadDatabase, StationId, StartDateUTC.ToUniversalTime, EndDateUTC.ToUniversalTime))
        ___BRDebug.ExitMethod2(DebugMode.Normal, "Success")
    End Sub

    ''' <summary>
    ''' Async Sub driven by the UI; it awaits the import and then jumps and reports, and any
    ''' cancelled prompt exits without touching the log.
    ''' </summary>
    Private Async Sub ImportHourIntoLogAsync()
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")

        ' Do we have a Log open?
        If RemoteMode OrElse TypeOf _Log IsNot MyriadLog Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Cannot import hours in RemoteMode")
            Exit Sub
        End If

        ' Ask user for a file to load
        Dim uiOpenFileDialog As New Microsoft.Win32.OpenFileDialog()

        ' Defaults used when there is no user or no preferences: no starting folder and the first
        ' filter entry.
        Dim lastPath = ""
        Dim lastFilterIndex As Integer = 1
        If CurrentUser?.Preferences IsNot Nothing Then
            lastPath = CurrentUser.Preferences.LogItems.LastImportPath
            lastFilterIndex = CurrentUser.Preferences.LogItems.LastImportFilterIndex
        End If

        With uiOpenFileDialog
            ' Filter entries are pipe-separated description and pattern pairs; FilterIndex is
            ' 1-based, so index 1 is the combined "Supported File Types" entry.
            .Filter = "Supported File Types|*.cls;*.csv;*.xml;*.log;*.asc;*.mml|" & _
                      "Media List Files (*.cls)|*.cls|" & _
                      "Comma Separated Variable Files (*.csv)|*.csv|" & _
                      "Myriad Main Log Files (*.mml)|*.mml|" & _
                      "Log Files (*.log;*.asc)|*.log;*.asc|" & _
                      "XML Files (*.xml)|*.xml"
            ' A stored index of -1 is mapped back to the first entry, since the dialog's indexes
            ' start at 1.
            .FilterIndex = IIf(lastFilterIndex = -1, 1, lastFilterIndex)
            ' The saved folder is only used while it is still a valid directory, so a removed or
            ' unreachable folder falls back to the dialog's own default.
            If lastPath > "" AndAlso ___BRGeneral.CheckDirectoryIsValid(lastPath, True) = ___BRGeneral.CheckDirectoryResultsEnum.IsValid Then .InitialDirectory = lastPath
            .Title = "Select the file to Load into the Log"
            .CheckFileExists = True
            .Multiselect = False
            .FileName = ""
            .DefaultExt = ""
        End With

        ' Cancelling the dialog leaves before anything is stored in the preferences.
        If Not uiOpenFileDialog.ShowDialog Then Exit Sub

        Dim strFileNames = uiOpenFileDialog.FileNames
        ' The folder and filter choice are saved as soon as a file is picked, even if a later
        ' prompt is cancelled.
        If uiOpenFileDialog.FileName > "" AndAlso CurrentUser?.Preferences IsNot Nothing Then
            ' Store for Next time
            CurrentUser.Preferences.LogItems.LastImportPath = IO.Path.GetDirectoryName(uiOpenFileDialog.FileName)
            CurrentUser.Preferences.LogItems.LastImportFilterIndex = uiOpenFileDialog.FilterIndex
        End If
        uiOpenFileDialog = Nothing
        ' Multiselect is off, so at most one name is returned and only the first element is used
        ' below.
        If strFileNames.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "No filename selected")
            Exit Sub
        End If

        ' Get the date range to load
        Dim LoadDateTimeUTC As DateTime = GetFirstHourThatNeedsImporting()

        ' Are we importing a single hour. Sort out what date/time is required
        Dim ImportSpecificHourPlaylist As TimeSpan = TimeSpan.FromSeconds(-1)

        ' Only used to detect the file type; the actual import is done by MyriadLog.
        Dim importLogFile As New ScheduledLogFile

        ' The file type decides which prompts appear and whether a single source hour is picked
        ' out of the file.
        Select Case importLogFile.GetLogFileType(strFileNames(0))
            ' Two prompts, both defaulting to the first hour needing import in local time: first
            ' the hour to take from the adverts file, then the day and hour in the log to load it
            ' into.
            Case MyriadCore6.LogFileTypeEnum.MyriadAdvertsLog
                ' Which hour to load, from which day
                Dim hourOfAdverts As TimeSpan = LoadDateTimeUTC.ToLocalTime().TimeOfDay
                ' The hour prompt returns False on cancel, which ends the method with the log
                ' unchanged.
                If Not SelectTimeWindow.Show(Me, hourOfAdverts, My.Resources.PlayoutStringResources.WhichHourDoYouWantToLoadFromAdvertLogIntoTodayQuestionText,
                                                           "Select date/time",
                                                           New SelectTimeWindow.SelectTimeWindowParams With {
                                                           .TimeCanOnlySelectHours = True,
                                                           .TimeParts = SelectTimeWindow.SelectTimeWindowParams.TimePartsEnum.HoursMinutesSeconds
                                                         }) Then Exit Sub
                Dim selectedDateUTC = LoadDateTimeUTC.ToLocalTime
                If Not SelectDateTimeWindow.Show(Me, selectedDateUTC, My.Resources.PlayoutStringResources.WhichDayHourInLogDoYouWantToLoadHoursAdvertsIntoQuestionText,
                                                           "Select date/time",
                                                           New SelectDateTimeWindow.SelectDateTimeWindowParams With {
                                                           .TimeCanOnlySelectHours = True,
                                                           .ShowSeconds = False
                                                           }) Then Exit Sub
                ' Get the corresponding date time
                LoadDateTimeUTC = selectedDateUTC.ToUniversalTime
                ' The chosen source hour becomes SpecificItems as seconds, e.g. 14:00 gives 50400,
                ' in place of the -1 that stands for no specific hour.
                ImportSpecificHourPlaylist = hourOfAdverts

            ' Music-type logs follow the same two-prompt flow as adverts logs, with music-specific
            ' prompt text.
            Case MyriadCore6.LogFileTypeEnum.MyriadLog,
                    MyriadCore6.LogFileTypeEnum.BCSLog,
                   MyriadCore6.LogFileTypeEnum.XMLPlaylist,
                    MyriadCore6.LogFileTypeEnum.RCSOnAirLog
                ' Which hour to load, from which day
                Dim hourOfMusic As TimeSpan = LoadDateTimeUTC.ToLocalTime().TimeOfDay
                If Not SelectTimeWindow.Show(Me, hourOfMusic, My.Resources.PlayoutStringResources.WhichHourDoYouWantToLoadFromMusicLogQuestionText,
                                                           "Select date/time",
                                                           New SelectTimeWindow.SelectTimeWindowParams With {
                                                           .TimeCanOnlySelectHours = True,
                                                           .TimeParts = SelectTimeWindow.SelectTimeWindowParams.TimePartsEnum.HoursMinutesSeconds
                                                         }) Then Exit Sub
                Dim selectedDateUTC = LoadDateTimeUTC.ToLocalTime
                If Not SelectDateTimeWindow.Show(Me, selectedDateUTC, My.Resources.PlayoutStringResources.WhichDayHourInLogDoYouWantToLoadHourIntoQuestionText,
                                                 "Select date/time",
                                                 New SelectDateTimeWindow.SelectDateTimeWindowParams With {
                                                 .TimeCanOnlySelectHours = True,
                                                 .ShowSeconds = False
                                                 }) Then Exit Sub
                ' Get the corresponding date time
                LoadDateTimeUTC = selectedDateUTC.ToUniversalTime
                ImportSpecificHourPlaylist = hourOfMusic

            ' Only the target day and hour are asked for here, so SpecificItems stays at -1.
            Case MyriadCore6.LogFileTypeEnum.RCSBreaksXML
                Dim selectedDateUTC = LoadDateTimeUTC.ToLocalTime
                If Not SelectDateTimeWindow.Show(Me, selectedDateUTC,
                                                 My.Resources.PlayoutStringResources.WhichDayHourInLogDoYouWantToLoadHourIntoQuestionText,
                                                 "Select date/time",
                                                 New SelectDateTimeWindow.SelectDateTimeWindowParams With {
                                                    .TimeCanOnlySelectHours = True,
                                                    .ShowSeconds = False
                                                 }) Then Exit Sub

                ' Get the corresponding date time
                LoadDateTimeUTC = selectedDateUTC.ToUniversalTime

            ' This format is refused outright, with a message and no import.
            Case MyriadCore6.LogFileTypeEnum.RCSXMLLog
                MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotImportSingleHourFromAnRcsXmlFileText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub

            ' Any other detected type is loaded as a list at the chosen target hour, again with
            ' SpecificItems left at -1.
            Case Else
                Dim selectedDateUTC = LoadDateTimeUTC.ToLocalTime
                If Not SelectDateTimeWindow.Show(Me, selectedDateUTC, My.Resources.PlayoutStringResources.WhichDayHourInLogDoYouWantToLoadListIntoQuestionText,
                                                           "Select date/time",
                                                           New SelectDateTimeWindow.SelectDateTimeWindowParams With {
                                                           .TimeCanOnlySelectHours = True,
                                                           .ShowSeconds = False
                                                           }) Then Exit Sub
                LoadDateTimeUTC = selectedDateUTC.ToUniversalTime

        End Select

        ' Load the hour into Log
        Dim DockedProgressClass As ProgressClass = Nothing
        ' The progress bar is only shown when an app callback exists; otherwise
        ' DockedProgressClass stays Nothing, and later code checks for that before using it.
        If AppCallback IsNot Nothing Then
            DockedProgressClass = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.ShowNumbers)
            With DockedProgressClass
                .MultiLineCaption = My.Resources.PlayoutStringResources.ImportingHourEllipsisText
                .AddAction(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.ImportingText)
            End With
            AppCallback.DisplayDockedProgressBar(Me, DockedProgressClass)
        End If

        ' Existing log content is not overwritten and play history is cleared for the imported
        ' items; SpecificItems carries the source hour in seconds, or -1.
        Dim importLogSectionParams As New MyriadLog.ImportLogSectionParams With {
            .FileName = strFileNames(0),
            .ImportDateUtc = LoadDateTimeUTC,
            .SilentMode = False,
            .OverwriteExisting = False,
            .ClearPlays = True,
            .SpecificItems = CSng(ImportSpecificHourPlaylist.TotalSeconds)
        }
        ' On success, the bar is set to 100%, the view moves to the imported hour, and then the
        ' bar is released so it stays up until the jump finishes.
        If Await CType(_Log, MyriadLog).ImportLogSectionAsync(importLogSectionParams) Then
            ' now jump to first hour
            If DockedProgressClass IsNot Nothing Then DockedProgressClass.CurrentActionProgress = 100
            Await JumpToAsync(importLogSectionParams.ImportDateUtc)

            If AppCallback IsNot Nothing Then
                AppCallback.ReleaseDockedProgressBar(Me, DockedProgressClass)
                DockedProgressClass = Nothing
            End If

            ' The warnings report covers only the imported hour, since the same start and end time
            ' is passed.
            If _Log.StationSettings.Scheduling.AutoWarningsReportAfterMainLogImport Then
                Dim rw = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduleWarningsReport(Me, _Log,
                                                                        importLogSectionParams.ImportDateUtc,
                                                                        importLogSectionParams.ImportDateUtc,
                                                                        False)
                ' Routes items opened from the report back into this view.
                If rw IsNot Nothing Then rw.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync
            End If

            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.HourFromLogFile0HasBeenImportedSuccessfullyText, importLogSectionParams.FileName),
                            ___BRGeneral.GetApplicationTitle,
                            MessageBoxButton.OK,
                            MessageBoxImage.Information)

        Else
            ' On failure only the progress bar is released; no message is shown here.
            If AppCallback IsNot Nothing Then
                AppCallback.ReleaseDockedProgressBar(Me, DockedProgressClass)
                DockedProgressClass = Nothing
            End If
        End If

        ___BRDebug.ExitMethod2(DebugMode.Normal, "Success")
    End Sub

#End Region

End Class
