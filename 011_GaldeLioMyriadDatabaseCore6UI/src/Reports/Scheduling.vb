' Builds and opens report windows for scheduling analysis and for the clock-assignment listing.
' Every public function follows the same sequence. It checks its required input and configures a
' report object with the database, the log or station and, where relevant, a UTC date range. It
' then sets the title prefix, wraps the report in a ReportWindow, replaces the grid columns with
' bindings to the report's row properties, attaches the window to the caller's window and shows
' it. No state is shared between calls: each call creates its own report and window and returns
' that window, or Nothing when the required input is missing.
Imports System.IO
Imports System.ComponentModel.DataAnnotations
Imports System.Threading.Tasks
Imports System.Windows.Data
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Reports.SchedulingReports
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI.Dialogs
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6.UI.Controls
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.ListingReports
Imports GaldeLio.MyriadMediaEngineCore6.Reports
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Data
Imports Xceed.Wpf.DataGrid
Imports GaldeLio.Directory6
Imports Microsoft.Web.WebView2.Core
Imports GaldeLio.MyriadMediaEngineCore6.UI

Namespace Reports
    ''' <summary>
    ''' Holds only shared functions and no fields, so nothing carries over from one report request
    ''' to the next.
    ''' </summary>
    Public Class Scheduling

#Region "Analysis"
        ''' <summary>
        ''' Opens the tested-items analysis for a single log item. When scheduledLog is Nothing it
        ''' returns Nothing and shows no window. Otherwise database must be a MyriadDatabase and
        ''' scheduledLog a MyriadLog, because DirectCast throws InvalidCastException for any other
        ''' runtime type.
        ''' </summary>
        Public Shared Function RunTestedLogItemsReport(parentElement As FrameworkElement,
                                                       database As MyriadDatabaseBase,
                                                       scheduledLog As ILog,
                                                       item As LogItem,
                                                       showAsDialog As Boolean) As ReportWindow
            If scheduledLog Is Nothing Then
                Return Nothing
            End If

            ' The LogItem report type is paired with the LogItem property below; unlike the
            ' media-item variant, this report is given no start or end date.
            Dim mediaRotationReport As New ItemTestedItemsReport(ItemTestedItemsReport.ReportTypeEnum.LogItem)
            mediaRotationReport.MyriadDatabase = DirectCast(database, MyriadDatabase)
            mediaRotationReport.Log = DirectCast(scheduledLog, MyriadLog)
            mediaRotationReport.LogItem = item
            With mediaRotationReport
                Dim stationNameSuffix = ""
                If scheduledLog.StationInfo IsNot Nothing Then
                    stationNameSuffix = String.Format("'{0}' -", scheduledLog.StationInfo.StationName)
                End If

                ' item.ToString is called directly, so a Nothing item raises
                ' NullReferenceException here rather than returning Nothing.
                .TitlePrefix = String.Format(My.Resources.AnalysisResources.ConsideredTestedItemsReportForColonValueText, item.ToString)
            End With

            Dim winReportWindow = New ReportWindow(mediaRotationReport)
            With winReportWindow
                .IsPrintable = False

                ' Both grids are cleared, but only ResultsRadGrid receives new columns, each bound
                ' by name to a row property such as MediaId or RuleName, so the row objects must
                ' expose exactly those property names.
                .ResultsGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.MediaResources.MediaIdText, .DataMemberBinding = New Binding("MediaId"), .Width = New GridViewLength(80)})
                ' Star widths divide the space left after the fixed columns of 80, 180 and 60
                ' pixels. Title, Artist and Details share it 2:2:3, so 700 spare pixels give them
                ' 200, 200 and 300.
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.TitleText, .DataMemberBinding = New Binding("Title"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.ArtistText, .DataMemberBinding = New Binding("Artist"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.RuleResources.RuleText, .DataMemberBinding = New Binding("RuleName"), .Width = New GridViewLength(180)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.PassText, .DataMemberBinding = New Binding("PassNumber"), .Width = New GridViewLength(60)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.DetailsText, .DataMemberBinding = New Binding("Details"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})

                ' If the caller passed a Window it becomes the owner directly; otherwise the
                ' window hosting the element is looked up. When no window is found, no owner is
                ' set and the report opens unowned.
                Dim parentWindow = TryCast(parentElement, Window)
                If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
                    parentWindow = Window.GetWindow(parentElement)
                End If
                If parentWindow IsNot Nothing Then
                    .Owner = parentWindow
                End If

                ' Centering uses the original element, not the resolved window, so the report
                ' appears over the control that requested it.
                HelperWpf.CenterOverElement(winReportWindow, parentElement)

                ' ShowDialog blocks until the user closes the report, so in dialog mode the
                ' returned window is already closed; Show returns at once and leaves it open.
                If showAsDialog Then
                    .ShowDialog()
                Else
                    .Show()
                End If
            End With

            Return winReportWindow
        End Function

        ''' <summary>
        ''' Opens the same tested-items analysis for one media item over a date range. The grid
        ''' shows the scheduled hour in place of the media id. The cast and null rules are the same
        ''' as for the log-item report.
        ''' </summary>
        Public Shared Function RunMediaItemTestedReport(parentElement As FrameworkElement,
                                                        database As MyriadDatabaseBase,
                                                        scheduledLog As ILog,
                                                        item As MediaItem,
                                                        startDateLocal As Date,
                                                        endDateLocal As Date,
                                                        showAsDialog As Boolean) As ReportWindow
            If scheduledLog Is Nothing Then
                Return Nothing
            End If

            Dim mediaRotationReport As New ItemTestedItemsReport(ItemTestedItemsReport.ReportTypeEnum.Item)
            mediaRotationReport.MyriadDatabase = DirectCast(database, MyriadDatabase)
            mediaRotationReport.Log = DirectCast(scheduledLog, MyriadLog)
            mediaRotationReport.MediaItem = item
            ' The dates are converted from local time before the report sees them. In a UTC+1
            ' zone, a local start of 10:00 becomes 09:00 UTC; a Date already of Utc kind is left
            ' unchanged.
            mediaRotationReport.StartDateUtc = startDateLocal.ToUniversalTime
            mediaRotationReport.EndDateUtc = endDateLocal.ToUniversalTime
            With mediaRotationReport
                Dim stationNameSuffix = ""
                If scheduledLog.StationInfo IsNot Nothing Then
                    stationNameSuffix = String.Format(My.Resources.DatabaseResources.ValueInValueHyphenText, item.ToString, scheduledLog.StationInfo.StationName)
                End If

                ' The title repeats the log-item wording and uses item.ToString, so a Nothing item
                ' throws here as well.
                .TitlePrefix = String.Format(My.Resources.AnalysisResources.ConsideredTestedItemsReportForColonValueText, item.ToString)
            End With

            Dim winReportWindow = New ReportWindow(mediaRotationReport)
            With winReportWindow
                .IsPrintable = False

                .ResultsGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Clear()
                ' ScheduledHour replaces the MediaId column of the log-item report; the other five
                ' columns and their widths are identical.
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.ScheduledHourText, .DataMemberBinding = New Binding("ScheduledHour"), .Width = New GridViewLength(180)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.TitleText, .DataMemberBinding = New Binding("Title"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.ArtistText, .DataMemberBinding = New Binding("Artist"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.RuleResources.RuleText, .DataMemberBinding = New Binding("RuleName"), .Width = New GridViewLength(180)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.PassText, .DataMemberBinding = New Binding("PassNumber"), .Width = New GridViewLength(60)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.DetailsText, .DataMemberBinding = New Binding("Details"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})

                Dim parentWindow = TryCast(parentElement, Window)
                If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
                    parentWindow = Window.GetWindow(parentElement)
                End If
                If parentWindow IsNot Nothing Then
                    .Owner = parentWindow
                End If

                HelperWpf.CenterOverElement(winReportWindow, parentElement)

                If showAsDialog Then
                    .ShowDialog()
                Else
                    .Show()
                End If
            End With

            Return winReportWindow
        End Function

        ''' <summary>
        ''' Counts rule failures per scheduled hour across a whole item type rather than one item.
        ''' The database and log are assigned as passed, with no casts, so any MyriadDatabaseBase
        ''' and ILog implementation is accepted.
        ''' </summary>
        Public Shared Function RunTopRuleFailsPerHourReport(parentElement As FrameworkElement,
                                                            database As MyriadDatabaseBase,
                                                            scheduledLog As ILog,
                                                            itemType As MyriadItemTypes,
                                                            startDateLocal As Date,
                                                            endDateLocal As Date,
                                                            showAsDialog As Boolean) As ReportWindow
            If scheduledLog Is Nothing Then
                Return Nothing
            End If

            Dim mediaRotationReport As New TopItemTestedItemsReport
            mediaRotationReport.MyriadDatabase = database
            mediaRotationReport.Log = scheduledLog
            mediaRotationReport.ItemType = itemType
            mediaRotationReport.StartDateUtc = startDateLocal.ToUniversalTime
            mediaRotationReport.EndDateUtc = endDateLocal.ToUniversalTime
            With mediaRotationReport
                Dim stationNameSuffix = ""
                ' The quoted station name feeds the second placeholder of the title. Without
                ' StationInfo, an empty string fills it, leaving only the item type's name.
                If scheduledLog.StationInfo IsNot Nothing Then
                    stationNameSuffix = String.Format("'{0}'", scheduledLog.StationInfo.StationName)
                End If

                .TitlePrefix = String.Format(My.Resources.DatabaseResources.TopValueRuleFailsPerHourForValueText, itemType.EnumName, stationNameSuffix)
            End With

            Dim winReportWindow = New ReportWindow(mediaRotationReport)
            With winReportWindow
                .IsPrintable = False

                .ResultsGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Clear()
                ' All three widths are fixed, totalling 640 pixels, with the rule name at 400
                ' taking most of it; no column stretches with the window.
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.ScheduledHourText, .DataMemberBinding = New Binding("ScheduledHour"), .Width = New GridViewLength(180)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.RuleResources.RuleText, .DataMemberBinding = New Binding("RuleName"), .Width = New GridViewLength(400)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.CountText, .DataMemberBinding = New Binding("RejectedCount"), .Width = New GridViewLength(60)})

                Dim parentWindow = TryCast(parentElement, Window)
                If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
                    parentWindow = Window.GetWindow(parentElement)
                End If
                If parentWindow IsNot Nothing Then
                    .Owner = parentWindow
                End If

                HelperWpf.CenterOverElement(winReportWindow, parentElement)

                If showAsDialog Then
                    .ShowDialog()
                Else
                    .Show()
                End If
            End With

            Return winReportWindow
        End Function
#End Region

#Region "Listing"
        ''' <summary>
        ''' Opens the clock-assignment listing for one station between two dates that are already
        ''' UTC, so no conversion is applied. A Nothing database yields a completed task whose
        ''' result is Nothing. When showAsDialog is set, the task completes only after the user
        ''' closes the window, because ShowDialog runs after the await.
        ''' </summary>
        Public Shared Async Function RunClockAssignmentReportAsync(parentElement As FrameworkElement,
                                                            database As MyriadDatabase,
                                                            stationId As Integer,
                                                            directory As DirectoryDatabase,
                                                            startDateUtc As Date,
                                                            endDateUtc As Date,
                                                            showAsDialog As Boolean) As Task(Of ReportWindow)
            If database Is Nothing Then
                Return Nothing
            End If

            'Fishing the station information first before doing anything else thread related
            Dim mediaRotationReport As New ClockAssignmentsReport(database, stationId) With {.DirectoryDatabase = directory} 'Non-thread method
            mediaRotationReport.StartDateUtc = startDateUtc
            mediaRotationReport.EndDateUtc = endDateUtc

            ' The null-conditional gives Nothing when the station is unknown; replacing it with an
            ' empty string keeps the title format from receiving a null argument.
            Dim stationName = database.GetStationInfo(stationId)?.StationName
            If stationName Is Nothing Then
                stationName = ""
            End If
            ' The feature check is the only awaited step. Its result decides whether the
            ' assignment-set and week-number columns are added. The window is created after it, on
            ' the thread the continuation resumes on.
            Dim isSplitAllowed = Await database.IsStationFeatureEnabledAsync(stationId, EnablerCodeFeaturesFlags.DaypartSplitting)

            With mediaRotationReport
                .TitlePrefix = String.Format(My.Resources.DatabaseResources.ClockAssignmentsForColonValueText, stationName)
            End With

            Dim winReportWindow = New ReportWindow(mediaRotationReport)
            With winReportWindow
                .ResultsGrid.Columns.Clear()

                ' Unlike the analysis reports, this listing can be printed, and its grid allows
                ' filtering.
                .IsPrintable = True
                winReportWindow.ResultsRadGrid.AutoExpandGroups = True
                .ResultsRadGrid.IsFilteringAllowed = True
                .ResultsRadGrid.Columns.Clear()

                ' The date column and the hour column both bind HourDateTimeUtc and differ only in
                ' their converter, one giving the local date and the other the local time of the
                ' same value.
                Dim timeGridColumn1 = New GridViewDataColumn() With {
                        .Name = "DayColumn",
                        .Header = My.Resources.DateTimeResources.DateText,
                        .ShowColumnWhenGrouped = False,
                        .DataMemberBinding = New Binding("HourDateTimeUtc") With {.Converter = New UtcToNiceLocalDateConverter},
                        .Width = New GridViewLength(200)}
                .ResultsRadGrid.Columns.Add(timeGridColumn1)
                ' Grouping on the date column gathers each day's hours under one header.
                ' AutoExpandGroups shows them expanded, and ShowColumnWhenGrouped set to False
                ' hides the date column, which would only repeat the header.
                winReportWindow.ResultsRadGrid.GroupDescriptors.Add(New ColumnGroupDescriptor() With {.Column = timeGridColumn1})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DateTimeResources.HourText, .DataMemberBinding = New Binding("HourDateTimeUtc") With {.Converter = New UtcToNiceLocalTimeConverter}, .Width = New GridViewLength(80), .TextAlignment = TextAlignment.Right})
                ' With daypart splitting enabled, two extra columns sit between the hour and the
                ' clock name. The order is then date, hour, assignment set, week, clock,
                ' presenters; without the feature it is date, hour, clock, presenters.
                If isSplitAllowed Then
                    .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.AssignmentSetText, .DataMemberBinding = New Binding("AssignmentSetName"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
                    .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DateTimeResources.WeekNumText, .DataMemberBinding = New Binding("WeekNumber"), .Width = New GridViewLength(60), .TextAlignment = TextAlignment.Right})
                End If
                ' Clock name and presenters share the remaining width equally at 3 stars each;
                ' with splitting on, the assignment set takes 2 stars of the same space.
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.ScheduleResources.ClockNameText, .DataMemberBinding = New Binding("ClockName"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.ShowTitlePresentersText, .DataMemberBinding = New Binding("PresenterNames"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})

                Dim parentWindow = TryCast(parentElement, Window)
                If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
                    parentWindow = Window.GetWindow(parentElement)
                End If
                If parentWindow IsNot Nothing Then
                    .Owner = parentWindow
                End If

                HelperWpf.CenterOverElement(winReportWindow, parentElement)

                If showAsDialog Then
                    .ShowDialog()
                Else
                    .Show()
                End If
            End With

            ' The returned window holds the report, so callers can reach its results; in dialog
            ' mode the window has already been closed by then.
            Return winReportWindow
        End Function

#End Region
    End Class
End Namespace
