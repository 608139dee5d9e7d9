' Opens scheduled-log reports in a window: each shared function builds one report object, fills in
' its log, database, UTC date range and title prefix, and wraps it in a ReportWindow. Where a
' report needs its own layout, the function then replaces the window's grid columns with columns
' bound to that report's result properties. Every function then sets the window's owner, centers
' it over the caller and shows it, either modally or not, and returns it. Each function returns
' Nothing without creating any UI when its required log or database is Nothing. The functions
' share no state and can be called in any order.
Imports System.Windows
Imports GaldeLio.Common6.WPF
Imports GaldeLio.CrontabBuilder6
Imports GaldeLio.Directory6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls

Namespace Reports
''' <summary>
''' Holds only shared functions, so it is used without creating an instance.
''' </summary>
Public Class ScheduledLog

    ''' <summary>
    ''' Uses the window's standard result columns and only renames the first one to the
    ''' scheduled-hour caption; printing stays enabled.
    ''' </summary>
    Public Shared Function RunScheduleWarningsReport(parentElement As FrameworkElement, scheduledLog As ILog, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing

        ' The station part of the title is the quoted station name followed by " -". For a station
        ' named North, the text inserted into the format is "'North' -". With no StationInfo, an
        ' empty string is inserted instead.
        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduleWarningsReport With {
            .Log = scheduledLog,
            .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc,
            .TitlePrefix = String.Format(My.Resources.DatabaseResources.ScheduleWarningsReportColonValueText, If(scheduledLog.StationInfo IsNot Nothing, $"'{scheduledLog.StationInfo.StationName}' -", ""))
        }
        Dim reportWindow As New ReportWindow(report) With {
            .FirstColumnCaption = My.Resources.DatabaseResources.ScheduledHourText,
            .IsPrintable = True
        }
        ' Works out the owner window. If the element passed in is itself a Window, that window is
        ' used; otherwise Window.GetWindow walks up to the window hosting the element.
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        ' A null element, or one not yet placed in a window, leaves Owner unset, so the report
        ' opens as an independent top-level window. An owned window stays above its owner and
        ' closes when the owner closes.
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        ' ShowDialog blocks until the user closes the report, so the caller gets back a window
        ' that is already closed. Show returns at once and leaves the window open.
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' Takes the database explicitly rather than from the log, and turns printing off because the
    ''' result columns are built here.
    ''' </summary>
    Public Shared Function RunScheduledLogDiscrepancyReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing
        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduledLogDiscrepancyReport() With {.MyriadDatabase = database, .Log = scheduledLog, .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc, .TitlePrefix = String.Format(My.Resources.DatabaseResources.ScheduledLogDiscrepancyReportValueColonText, If(scheduledLog.StationInfo IsNot Nothing, $"'{scheduledLog.StationInfo.StationName}' -", ""))}
        Dim reportWindow As New ReportWindow(report) With {.IsPrintable = False}
        ' Clears the standard columns from both grids before the bound columns are added, so the
        ' window's default layout is not kept in either grid.
        reportWindow.ResultsGrid.Columns.Clear()
        With reportWindow.ResultsRadGrid
            .Columns.Clear()
            ' Each binding path must match a public property name on the report's result rows. A
            ' misspelt path does not throw; it only leaves that column blank. Widths are 180 and
            ' 80 pixels fixed, and the rest of the space is split 3:3:2:2:2:2 across the star
            ' columns. For example, 1,000 spare pixels give Title and Artist about 214 each and
            ' the other four about 143 each.
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.ScheduledHourText, .DataMemberBinding = New Data.Binding("ScheduledHour"), .Width = New GridViewLength(180)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.MediaResources.MediaIdText, .DataMemberBinding = New Data.Binding("MediaId"), .Width = New GridViewLength(80)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.TitleText, .DataMemberBinding = New Data.Binding("Title"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.ArtistText, .DataMemberBinding = New Data.Binding("Artist"), .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.MediaResources.ItemTypeText, .DataMemberBinding = New Data.Binding("ItemType"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.CategoryText, .DataMemberBinding = New Data.Binding("Category"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.StatusText, .DataMemberBinding = New Data.Binding("Status"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.LocationText, .DataMemberBinding = New Data.Binding("LocationName"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
        End With
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' Reads the database from the log itself instead of taking it as a parameter. The title is
    ''' built by the shared window-title helper rather than by String.Format.
    ''' </summary>
    Public Shared Function RunScheduledHourInformationReport(parentElement As FrameworkElement, scheduledLog As ILog, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing

        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduledHourInformationReport() With {
            .MyriadDatabase = scheduledLog.MyriadDatabaseBasic,
            .Log = scheduledLog,
            .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc,
            .TitlePrefix = DbCoreUIShared.GetWindowTitle(My.Resources.DatabaseResources.ScheduledLogHourInformationReportText,
                If(scheduledLog.StationInfo IsNot Nothing, $"'{scheduledLog.StationInfo.StationName}' -", ""))
        }
        Dim reportWindow As New ReportWindow(report)
        With reportWindow
            ' Switches the window to its hour-grid layout and disables printing. The columns below
            ' are then built for that grid.
            .HourGridMode = True
            .IsPrintable = False
            With .ResultsGrid
                .Columns.Clear()
                ' Single selection by cell, combined with cell-only keyboard navigation, means the
                ' user picks exactly one day-and-hour cell rather than a whole row.
                .SelectionMode = System.Windows.Controls.SelectionMode.Single
                .SelectionUnit = Xceed.Wpf.DataGrid.SelectionUnit.Cell
                .NavigationBehavior = Xceed.Wpf.DataGrid.NavigationBehavior.CellOnly
                ' FindResource searches the window's resources and then up through the
                ' application's resources. It throws if the key is found nowhere, so both template
                ' keys must be defined.
                Dim rowHeaderTemplate As DataTemplate = reportWindow.FindResource("LogHourInfoRowHeaderTemplate")
                ' The first column shows each row's Header property, drawn through the row-header
                ' template, at a fixed 140 pixels.
                .Columns.Add(New Xceed.Wpf.DataGrid.Column() With {
                         .Title = My.Resources.SchedulingResources.ScheduledDayText,
                         .FieldName = "Header",
                         .Width = New Xceed.Wpf.DataGrid.ColumnWidth(140),
                         .CellVerticalContentAlignment = VerticalAlignment.Center,
                         .CellHorizontalContentAlignment = HorizontalAlignment.Stretch,
                         .CellContentTemplate = rowHeaderTemplate
                    })
                Dim hourTemplate As DataTemplate = reportWindow.FindResource("LogHourInfoTemplate")
                ' Builds one column for each hour, 0 to 23, titled "00" to "23". Each column binds
                ' to HourStatus[n], so every row needs an HourStatus entry at each of those 24
                ' indexes. Each hour column has a star width of 1, so they share the leftover
                ' width equally. For example, a 1,100-pixel grid leaves 960 pixels after the
                ' header column, which gives 40 pixels per hour. A MinWidth of 0 lets the hour
                ' columns shrink with no lower limit.
                For hourNumber As Integer = 0 To 23
                    .Columns.Add(New Xceed.Wpf.DataGrid.Column() With {
                         .Title = hourNumber.ToString("00"),
                         .FieldName = $"HourStatus[{hourNumber}]",
                         .Width = New Xceed.Wpf.DataGrid.ColumnWidth(1, Xceed.Wpf.DataGrid.ColumnWidthUnitType.Star),
                         .MinWidth = 0,
                         .CellContentTemplate = hourTemplate
                    })
                Next
            End With

        End With
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' Takes the concrete log and database types rather than their interface or base types. It
    ''' keeps the standard two-column layout, relabelled as description and value, and leaves
    ''' printing enabled.
    ''' </summary>
    Public Shared Function RunScheduleLogHourSummaryReport(parentElement As FrameworkElement, scheduledLog As MyriadLog, myriadDatabase As MyriadDatabase, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing

        ' The database comes from the caller rather than from the log, and the title uses the same
        ' station prefix rule as the other reports.
        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduledHourSummaryReport() With {
            .Log = scheduledLog,
            .MyriadDatabase = myriadDatabase,
            .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc,
            .TitlePrefix = String.Format(My.Resources.AnalysisResources.ScheduleHourSummaryReportColonValueText,
                If(scheduledLog.StationInfo IsNot Nothing, $"'{scheduledLog.StationInfo.StationName}' -", ""))
        }
        Dim reportWindow As New ReportWindow(report) With {
            .FirstColumnCaption = My.Resources.GeneralResources.DescriptionText,
            .SecondColumnCaption = My.Resources.GeneralResources.ValueText,
            .IsPrintable = True
        }
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' Limits the report to the single media item given by mediaId, within the date range, and lays
    ''' out one row per scheduled occurrence.
    ''' </summary>
    Public Shared Function RunScheduledMediaItemReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, mediaId As Integer, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing

        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduledMediaItemReport() With {
            .MyriadDatabase = database,
            .Log = scheduledLog,
            .MediaId = mediaId,
            .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc,
            .TitlePrefix = My.Resources.AnalysisResources.ScheduledLogListenerRequestsReportTitleText
        }
        Dim reportWindow As New ReportWindow(report) With {.IsPrintable = False}
        ' Same column reset as the discrepancy report. The hour and start-time columns are fixed
        ' at 180 and 100 pixels, and title, subtitle and status share the remaining width equally.
        reportWindow.ResultsGrid.Columns.Clear()
        With reportWindow.ResultsRadGrid
            .Columns.Clear()
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.ScheduledHourText, .DataMemberBinding = New Data.Binding("ScheduledHour"), .Width = New GridViewLength(180)})
            ' EstimatedStartDateTime is displayed in whatever format the bound value produces by
            ' default, because this column sets no format string.
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DateTimeResources.StartTimeText, .DataMemberBinding = New Data.Binding("EstimatedStartDateTime"), .Width = New GridViewLength(100)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.TitleText, .DataMemberBinding = New Data.Binding("ItemTitle"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.SubTitleText, .DataMemberBinding = New Data.Binding("ItemSubTitle"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralResources.StatusText, .DataMemberBinding = New Data.Binding("Status"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
        End With
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' Same window and column set as the media-item report, but with no media filter, so it covers
    ''' every listener request in the range.
    ''' </summary>
    Public Shared Function RunScheduledLogListenerRequestsReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
        If scheduledLog Is Nothing Then Return Nothing

        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.ScheduledLogListenerRequestsReport() With {
            .MyriadDatabase = database,
            .Log = scheduledLog,
            .StartDateUtc = startDateTimeUtc, .EndDateUtc = endDateTimeUtc,
            .TitlePrefix = My.Resources.AnalysisResources.ScheduledLogListenerRequestsReportTitleText
        }
        Dim reportWindow As New ReportWindow(report) With {.IsPrintable = False}
        reportWindow.ResultsGrid.Columns.Clear()
        ' The binding paths must match the properties of this report's result rows, which are
        ' named the same as in the media-item report.
        With reportWindow.ResultsRadGrid
            .Columns.Clear()
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.ScheduledHourText, .DataMemberBinding = New Data.Binding("ScheduledHour"), .Width = New GridViewLength(180)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DateTimeResources.StartTimeText, .DataMemberBinding = New Data.Binding("EstimatedStartDateTime"), .Width = New GridViewLength(100)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.TitleText, .DataMemberBinding = New Data.Binding("ItemTitle"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralMediaResources.SubTitleText, .DataMemberBinding = New Data.Binding("ItemSubTitle"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.GeneralResources.StatusText, .DataMemberBinding = New Data.Binding("Status"), .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
        End With
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function

    ''' <summary>
    ''' This report is tied to a station rather than a log, so the guard checks the database
    ''' instead. The station id and database go into the report's constructor, not into properties.
    ''' </summary>
    Public Shared Function RunAiVoiceLinkCreationReport(parentElement As FrameworkElement, database As MyriadDatabase, stationId As Integer, directory As DirectoryDatabase, startDateUtc As Date, endDateUtc As Date, showAsDialog As Boolean) As ReportWindow
        If database Is Nothing Then Return Nothing
        Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.ScheduledLog.AiVoiceLinkCreationReport(database, stationId) With {
            .DirectoryDatabase = directory,
            .StartDateUtc = startDateUtc, .EndDateUtc = endDateUtc
        }

        ' The null-conditional call yields Nothing for an unknown station id. String.Format
        ' renders Nothing as an empty string, so the title still forms, just without a station
        ' name.
        Dim stationName As String = database.GetStationInfo(stationId)?.StationName
        report.TitlePrefix = String.Format(My.Resources.VoiceResources.AiVoiceLinkCreationReportForColonValueText, stationName)
        Dim reportWindow As New ReportWindow(report)
        With reportWindow
            ' Both grids are cleared inside the With block, in the same order as the other custom
            ' reports, and printing is left enabled.
            .ResultsGrid.Columns.Clear()
            .IsPrintable = True
            With .ResultsRadGrid
                .Columns.Clear()
                ' The caption column is left-aligned text. The word and character counts are
                ' right-aligned so their digits line up for comparison.
                .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.CreatedForColonText, .DataMemberBinding = New Data.Binding("Caption"), .Width = New Telerik.Windows.Controls.GridViewLength(150), .TextAlignment = TextAlignment.Left})
                .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.WordCountText, .DataMemberBinding = New Data.Binding("WordCount"), .Width = New Telerik.Windows.Controls.GridViewLength(100), .TextAlignment = TextAlignment.Right})
                .Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = My.Resources.DatabaseResources.CharCountText, .DataMemberBinding = New Data.Binding("CharacterCount"), .Width = New Telerik.Windows.Controls.GridViewLength(100), .TextAlignment = TextAlignment.Right})
            End With
        End With
        Dim parentWindow As Window = TryCast(parentElement, Window)
        If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
        If parentWindow IsNot Nothing Then reportWindow.Owner = parentWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
            reportWindow.ShowDialog()
        Else
            reportWindow.Show()
        End If
        Return reportWindow
    End Function
End Class
End Namespace
