' Collects report options from the user through message boxes, an input box and date/time range
' dialogs, then passes them to the shared report runners along with the application's Myriad or
' Directory database. Most date-driven entry points follow one order: build a default local range,
' let the user edit it, stamp both ends as local time, convert them to UTC, run the report, then
' attach OpenReportItemHandlerAsync to any returned ReportWindow. Cancelling any prompt returns
' early without running the report. Failures inside each Try are passed to BRDebug.ReportError
' with a resource message. OpenReportItemHandlerAsync later picks a follow-up window based on the
' type of report item the user opens.
Option Explicit On
Option Strict On

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6.UI.ContactsUi
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.Media
Imports GaldeLio.MyriadDatabaseCore6.Reports.PlayLog
Imports GaldeLio.MyriadDatabaseCore6.Reports.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.UI.MessageDialogs
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports.Media
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports.PlayLog
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports.Users
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' Holds only Shared methods and no fields, so every entry point depends only on its arguments and
''' on the databases and current user exposed by My.Application.
''' </summary>
Public Class ReportManagement

    ''' <summary>
    ''' Passes the application's media collection and the given attributes station id straight to
    ''' the shared statistics runner. Nothing is returned, so no report-item handler is attached
    ''' here.
    ''' </summary>
    Public Shared Sub RunDetailedMediaStatisticsReport(parentElement As FrameworkElement, attributesStationId As Integer)
        Try
            MyriadDatabaseCore6.UI.Reports.Media.RunMediaStatisticsReport(parentElement, My.Application.MyriadDatabase.Media, attributesStationId)

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingMediaStatisticsReportErrorText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    Public Shared Sub RunGraphicalMediaStatisticsReport(parentElement As FrameworkElement, station As StationInfoViewModel)
        Try
            ' The window gets the database, the station view model and the current user from
            ' My.Application, so statistics are built for whoever is signed in.
            Dim statisticsWindow As Window = New MediaStatisticsWindow(My.Application.MyriadDatabase, station, My.Application.CurrentUser)
            ' Window.GetWindow finds the window that contains parentElement, so any element inside
            ' a window can be passed. Show is non-modal, so "Success" is logged as soon as the
            ' window opens, not when it closes.
            statisticsWindow.Owner = Window.GetWindow(parentElement)
            statisticsWindow.Show()

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingMediaStatisticsReportErrorText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether to limit the future-moves report to pending moves, runs it, and routes item
    ''' opening to OpenReportItemHandlerAsync.
    ''' </summary>
    Public Shared Sub RunMediaFutureMovesReport(parentElement As FrameworkElement)
        BRDebug.EnterMethod(DebugMode.Production)
        Try
            Dim params As New MediaFutureMovesReport.MediaFutureMovesReportParams()

            ' The last argument makes Yes the default button. Each of the three answers is handled
            ' below.
            Select Case MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.DoYouWantToOnlySeePendingFutureMovesIEThoseThatHaveNotYetHappenedQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                Case MessageBoxResult.Yes
                    params.Status = FutureMoveStatusEnum.Pending
                ' No leaves Status as the params constructor set it, so no pending-only filter is
                ' applied.
                Case MessageBoxResult.No

                Case MessageBoxResult.Cancel
                    ' Exit Sub inside the Try leaves before ExitMethod is reached, so a cancel
                    ' writes neither the "Success" nor the "Failed" exit log.
                    Exit Sub
            End Select

            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.Media.RunMediaFutureMoves(parentElement, My.Application.MyriadDatabase, params, False)
            ' The runner can return Nothing, so the delegate is only attached when a window comes
            ' back. Opening an item then reaches OpenReportItemHandlerAsync, which shows a
            ' MediaItemFutureMovesWindow for future-move rows.
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingMediaFutureMovesReportErrorText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Runs against the Directory database rather than the Myriad database. Contact rows opened
    ''' from this report reach the Contact branch of OpenReportItemHandlerAsync.
    ''' </summary>
    Public Shared Sub RunUserSummaryReport(parentElement As FrameworkElement)
        BRDebug.EnterMethod(DebugMode.Production)
        Try
            Dim window As ReportWindow = RunUsersSummaryReport(parentElement, My.Application.DirectoryDatabase, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingTheUserSummaryReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the given range as-is when both bounds are supplied; otherwise it shows a range dialog
    ''' seeded with a three-week default. Only the report call sits inside the Try.
    ''' </summary>
    Friend Shared Sub ExecuteRunScheduledHourInfoReport(parentElement As FrameworkElement, scheduledLog As ILog, startDateTimeLocal As DateTime?, endDateTimeLocal As DateTime?)
        BRDebug.EnterMethod(DebugMode.Production)
        ' Default range, with S as the value ModGeneral.StartOfWeek returns for today: the start
        ' is S minus 7 days and the end is S plus 14 days minus one minute. That spans 21 days
        ' less a minute.
        Dim startOfNextWeek As DateTime = ModGeneral.StartOfWeek(Date.Now.Date)
        Dim weekBeforeStart As DateTime = startOfNextWeek.AddDays(-7)
        Dim twoWeekTimeStart As Date = weekBeforeStart.Date
        Dim twoWeekTimeEnd As DateTime = twoWeekTimeStart.AddDays(21).AddMinutes(-1)

        Dim startDateTime As DateTime
        Dim endDateTime As DateTime
        ' A single missing bound is enough to fall back to the dialog. Any value supplied for the
        ' other bound is then ignored.
        If startDateTimeLocal Is Nothing OrElse endDateTimeLocal Is Nothing Then
            startDateTime = weekBeforeStart
            endDateTime = twoWeekTimeEnd
            Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

            If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunScheduledLogHourInformationReportText, "Select date/time", params) Then
                BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
                Exit Sub
            End If
        Else
            ' CDate unwraps the Nullable(Of DateTime). Both values are known to be present because
            ' the If above ruled out Nothing.
            startDateTime = CDate(startDateTimeLocal)
            endDateTime = CDate(endDateTimeLocal)
        End If

        ' SpecifyKind only relabels the value as local without shifting the clock time.
        ' ToUniversalTime below then converts it. For example, 14:00 local on a UTC+1 machine
        ' becomes 13:00 UTC.
        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            ' The scheduled log is passed without a database argument. The UTC bounds are the ones
            ' the user chose (or was given) in local time.
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduledHourInformationReport(parentElement, scheduledLog, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingScheduleWarningsReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Always shows the range dialog, defaulting to yesterday's midnight through the end of the
    ''' current hour today.
    ''' </summary>
    Friend Shared Sub RunScheduleDiscrepanciesReport(parentElement As FrameworkElement, scheduledLog As ILog)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim today As DateTime = Date.Now.Date
        Dim yesterday As DateTime = today.AddDays(-1)

        Dim startDateTime = yesterday
        ' For example, at 14:25 the default runs from yesterday 00:00:00 to today 14:59:59, so the
        ' current hour is included in full.
        Dim endDateTime = Date.Now.Date.AddHours(Date.Now.Hour).AddMinutes(59).AddSeconds(59)

        Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunScheduledLogDiscrepanciesReportText, "Select date/time", params) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduledLogDiscrepancyReport(parentElement, My.Application.MyriadDatabase, scheduledLog, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingTheScheduleDiscrepancyReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a non-modal duplicate-media search window for the first active station. There is no
    ''' Try here, so any exception goes to the caller.
    ''' </summary>
    Friend Shared Sub RunDuplicateMediaReport(parentElement As FrameworkElement)
        Dim stationId As Integer = My.Application.GetFirstActiveStationId
        Dim searchWindow As New DuplicateMediaSearchWindow(My.Application.MyriadDatabase, stationId)
        ' Unlike the other entry points, parentElement is cast directly, so it must itself be a
        ' Window or this line throws InvalidCastException.
        searchWindow.Owner = CType(parentElement, Window)
        CenterOverElement(searchWindow, parentElement)
        ' SetupViewTile gets the same station id the window was built with, so both refer to one
        ' station.
        My.Application.SetupViewTile(searchWindow, My.Application.MyriadDatabase, stationId)
        searchWindow.Show()
    End Sub

    ''' <summary>
    ''' Runs the hour summary for the chosen range. The default range runs from the start of the
    ''' current hour to the end of today.
    ''' </summary>
    Friend Shared Sub RunScheduleSummaryReport(parentElement As FrameworkElement, scheduledLog As ILog)
        BRDebug.EnterMethod(DebugMode.Production)

        ' At 14:25 the default is today 14:00:00 to today 23:59:59. The end uses
        ' startDateTime.Date, so the hour offset does not carry into it.
        Dim startDateTime = Date.Now.Date.AddHours(Date.Now.Hour)
        Dim endDateTime = startDateTime.Date.Add(New TimeSpan(23, 59, 59))

        Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunScheduledLogSummaryReportText, "Select date/time", params) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            ' The report needs a MyriadLog, so scheduledLog must be one. Otherwise CType throws
            ' InvalidCastException, which this Try catches and reports.
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduleLogHourSummaryReport(parentElement, CType(scheduledLog, MyriadLog), My.Application.MyriadDatabase, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingTheScheduleDiscrepancyReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to the whole of today, 00:00:00 to 23:59:59, before the user edits the range.
    ''' </summary>
    Friend Shared Sub RunScheduledLogListenerRequestsReport(parentElement As FrameworkElement, scheduledLog As ILog)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim startDateTime = Date.Now.Date
        Dim endDateTime = startDateTime.Date.Add(New TimeSpan(23, 59, 59))

        Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunScheduledLogSummaryReportText, "Select date/time", params) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            ' This runner takes the application's Myriad database as well as the log, unlike the
            ' warnings and hour-info runners, which take only the log.
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduledLogListenerRequestsReport(parentElement, My.Application.MyriadDatabase, scheduledLog, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingTheScheduledLogListenerRequestsReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Same default range as the summary report: start of the current hour through 23:59:59 today.
    ''' At 09:40 that gives 09:00:00 to 23:59:59.
    ''' </summary>
    Friend Shared Sub RunScheduleWarningsReport(parentElement As FrameworkElement, scheduledLog As ILog)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim startDateTime = Date.Now.Date.AddHours(Date.Now.Hour)
        Dim endDateTime = startDateTime.Date.Add(New TimeSpan(23, 59, 59))

        Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunScheduledLogWarningsReportText, "Select date/time", params) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduleWarningsReport(parentElement, scheduledLog, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.DatabaseResources.DisplayingScheduleWarningsReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Reports rule failures per hour for one item type over the chosen range, which defaults to
    ''' the current hour through the end of today.
    ''' </summary>
    Friend Shared Sub RunTopRuleFailsReport(parentElement As FrameworkElement, itemType As MyriadItemTypes, scheduledLog As ILog)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim startDateTime = Date.Now.Date.AddHours(Date.Now.Hour)
        Dim endDateTime = startDateTime.Date.Add(New TimeSpan(23, 59, 59))

        Dim params As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.RuleResources.RunTopRuleFailsReportText, "Select date/time", params) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            ' The database comes from scheduledLog.MyriadDatabaseBasic rather than My.Application.
            ' The report therefore reads from the database the log belongs to.
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.Scheduling.RunTopRuleFailsPerHourReport(parentElement, scheduledLog.MyriadDatabaseBasic, scheduledLog, itemType, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.RuleResources.DisplayingTopRuleFailsReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Runs three prompts in order: an optional category filter, an item count and a date range.
    ''' Cancelling any of them abandons the report. The report is limited to on-air plays and 100
    ''' items unless changed.
    ''' </summary>
    Friend Shared Sub RunMostPlayedReport(parentElement As FrameworkElement, stationId As Integer?, itemType As MyriadItemTypes)
        BRDebug.EnterMethod(DebugMode.Production)

        ' stationId.Value requires the nullable to hold a value. This sits outside any Try, so a
        ' missing id raises InvalidOperationException to the caller.
        Dim params As New MostPlayedReport.MostPlayedReportParams With {.StationId = stationId.Value, .ItemType = itemType, .IsOnAir = True, .MaxNumberOfItems = 100}

        Select Case MessageBox.Show(MyriadDatabaseCore6.My.Resources.AnalysisResources.DoYouWantToLimitMostPlayedReportToOnlyItemsWithSpecificCategoryAttributeQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            Case MessageBoxResult.Yes
                ' The attribute dialog works with the station's attributes id, which may differ
                ' from stationId itself.
                Dim attributesStationId = My.Application.MyriadDatabase.GetStationAttributesId(CInt(stationId))

                ' Seeds the dialog with a System attribute numbered 1 and an empty name for the
                ' chosen item type, converted to MediaItemTypes.
                Dim attribute As New StationAttribute(attributesStationId, CType(itemType, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.System, 1, "")

                Dim attributeWindow As New SelectStationAttributeWindow(My.Application.MyriadDatabase, CType(itemType, MediaItemTypes), attribute, attributesStationId, Nothing, Nothing)
                If parentElement IsNot Nothing Then attributeWindow.Owner = Window.GetWindow(parentElement)
                ' Cancelling the attribute picker ends the whole report, not just the filter step.
                If Not attributeWindow.ShowDialog() Then Exit Sub

                attribute = CType(attributeWindow.SelectedAttribute, StationAttribute)
                ' Only a positive AttributeNumber sets a filter. A selection numbered 0 or below
                ' leaves the report unfiltered, the same as answering No.
                If attribute.AttributeNumber > 0 Then
                    params.AttributeType = attribute.AttributeType
                    params.AttributeNumber = attribute.AttributeNumber
                End If
            Case MessageBoxResult.No

            ' Covers Cancel, which is also what the box returns when closed from its title bar.
            Case Else
                Exit Sub
        End Select

        Dim maxNumberOfItemsSText As String = "100"
        ' The user's entry is read back afterwards from maxNumberOfItemsSText, which starts at
        ' "100". A False result means the box was cancelled.
        If Not GoodInputBox.Show(parentElement, MyriadDatabaseCore6.My.Resources.AnalysisResources.MostPlayedItemCountQuestionText, maxNumberOfItemsSText, params.MaxNumberOfItems.ToString, MyriadDatabaseCore6.My.Resources.AnalysisResources.MostPlayedReportText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numeric)) Then
            Exit Sub
        End If

        ' Val reads leading digits and stops at the first character it cannot use. "25" gives 25,
        ' "12ab" gives 12 and an empty entry gives 0.
        Dim number As Double = Val(maxNumberOfItemsSText)

        ' Only negative numbers abort. A count of 0 goes through as MaxNumberOfItems = 0.
        If number < 0 Then
            Exit Sub
        End If

        ' CInt rounds to the nearest even integer on a half. For example, 2.5 becomes 2 and 3.5
        ' becomes 4.
        params.MaxNumberOfItems = CInt(number)

        ' Defaults to the seven whole days before today. Start is 7 days ago at 00:00:00 and end
        ' is yesterday at 23:59:59, so today is excluded.
        Dim startDateTime = Date.Now.Date.AddDays(-7)
        Dim endDateTime = startDateTime.Date.AddDays(7).AddSeconds(-1)

        Dim selectDateTimeParams As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunMostPlayedReportText, "Select date/time", selectDateTimeParams) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            ' The params object carries the station, item type, on-air flag, item count and any
            ' attribute filter chosen above. The dates travel separately as UTC.
            Dim window2 As ReportWindow = MyriadDatabaseCore6.UI.Reports.PlayLog.RunMostPlayedReport(parentElement, My.Application.MyriadDatabase, params, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window2 IsNot Nothing Then window2.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.AnalysisResources.DisplayingMostPlayedReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Checks user history for AI voice link creation at one station. The Directory database is
    ''' passed as well as the Myriad one.
    ''' </summary>
    Public Shared Sub RunAiVoiceLinkCreationReport(parentElement As FrameworkElement, stationId As Integer)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim startDateTime = Date.Now.Date.AddDays(-7)
        ' The end is today's midnight minus one second, so the default covers the previous seven
        ' full days, the same as the most-played default.
        Dim endDateTime = Date.Now.Date.AddSeconds(-1)

        Dim selectDateTimeParams As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.VoiceResources.EnterStartEndDatesToCheckUserHistoryForAiVoiceLinkCreationText, "Select date/time", selectDateTimeParams) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)

        Try
            Dim window As ReportWindow = MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunAiVoiceLinkCreationReport(parentElement, My.Application.MyriadDatabase, stationId, My.Application.DirectoryDatabase, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.VoiceResources.DisplayingAiVoiceLinkCreationReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Because this is an Async Sub, the caller regains control at the first Await that does not
    ''' complete at once and cannot wait for the report.
    ''' </summary>
    Friend Shared Async Sub RunClockAssignmentReportAsync(parentElement As FrameworkElement, stationId As Integer)
        BRDebug.EnterMethod(DebugMode.Production)

        Dim startDateTime = ModGeneral.StartOfWeek(Date.Now)
        ' The end is one hour before seven days after the start. If StartOfWeek returns a
        ' midnight, the range stops at 23:00 on the sixth day after it, not 23:59.
        Dim endDateTime = startDateTime.AddDays(7).AddHours(-1)

        Dim selectDateTimeParams As New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True}

        If Not GaldeLio.Common6.UI.SelectDateTimeRangeWindow.Show(parentElement, startDateTime, endDateTime, MyriadDatabaseCore6.My.Resources.AnalysisResources.RunClockAssignmentReportText, "Select date/time", selectDateTimeParams) Then
            BRDebug.ExitMethod(DebugMode.Production, "User cancelled date selection")
            Exit Sub
        End If

        startDateTime = DateTime.SpecifyKind(startDateTime, DateTimeKind.Local)
        endDateTime = DateTime.SpecifyKind(endDateTime, DateTimeKind.Local)
        Try
            ' Awaiting inside the Try means a fault in the report task is still caught and
            ' reported here.
            Dim window As ReportWindow = Await MyriadDatabaseCore6.UI.Reports.Scheduling.RunClockAssignmentReportAsync(parentElement, My.Application.MyriadDatabase, stationId, My.Application.DirectoryDatabase, startDateTime.ToUniversalTime, endDateTime.ToUniversalTime, False)
            If window IsNot Nothing Then window.OpenReportItemDelegate = AddressOf OpenReportItemHandlerAsync

            BRDebug.ExitMethod(DebugMode.Production, "Success")
        Catch ex As Exception
            BRDebug.ReportError(MyriadDatabaseCore6.My.Resources.RuleResources.DisplayingTopRuleFailsReportText, ex, False)
            BRDebug.ExitMethod(DebugMode.Production, "Failed")
        End Try
    End Sub

    ''' <summary>
    ''' Picks a follow-up window from the runtime type of the opened item and sets e.Handled once
    ''' one is shown. Items of any other type leave e.Handled untouched.
    ''' </summary>
    Friend Shared Async Sub OpenReportItemHandlerAsync(sender As Object, e As IAppCallback.OpenReportItemEventArgs)
        If TypeOf e.ReportItem Is MostPlayedReport.MostPlayedReportItem Then
            Dim mostPlayed As MostPlayedReport.MostPlayedReportItem = CType(e.ReportItem, MostPlayedReport.MostPlayedReportItem)
            ' The operation window's caption joins the id, artist and title. Media 1234 by "A"
            ' titled "T" gives "1234  A - T", with two spaces after the id.
            Dim titleText As String = mostPlayed.MediaId.ToString & "  " & mostPlayed.ArtistName & " - " & mostPlayed.ItemTitle
            ' When the operation window reports False, e.Handled is not set and control falls
            ' through to the remaining type checks.
            If Await My.Application.DisplayScheduledMediaOperationWindowAsync(Window.GetWindow(CType(sender, DependencyObject)), mostPlayed.MediaId, titleText) Then
                e.Handled = True
                Exit Sub
            End If
        End If

        If TypeOf e.ReportItem Is MediaFutureMovesReport.MediaFutureMovesReportItem Then
            Dim playItem As MediaFutureMovesReport.MediaFutureMovesReportItem = CType(e.ReportItem, MediaFutureMovesReport.MediaFutureMovesReportItem)
            ' The window is built from the application database and the item's MediaId, not from
            ' the report's own data.
            Dim futureMovesWindow As New MediaItemFutureMovesWindow(My.Application.MyriadDatabase, playItem.MediaId)
            futureMovesWindow.Owner = Window.GetWindow(CType(sender, DependencyObject))
            Dim title As String = futureMovesWindow.Title
            ' Appends the item title to the window's existing title, so a title "X" and an item
            ' "Y" give "X: Y".
            futureMovesWindow.Title = title & ": " & playItem.ItemTitle

            futureMovesWindow.Show()
            e.Handled = True
            Exit Sub
        End If

        If TypeOf e.ReportItem Is Directory6.Contact Then
            Dim contact As Directory6.Contact = CType(e.ReportItem, Directory6.Contact)
            Dim contactWindow As New ContactWindow(My.Application.DirectoryDatabase)
            ' InitialiseAsync is awaited before Owner is set and Show is called, so the contact
            ' window is loaded before it appears.
            Await contactWindow.InitialiseAsync(contact, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            contactWindow.Owner = Window.GetWindow(CType(sender, DependencyObject))

            contactWindow.Show()
            e.Handled = True
            Exit Sub
        End If
    End Sub
End Class
