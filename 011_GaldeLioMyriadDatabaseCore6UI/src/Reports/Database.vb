' Builds and opens read-only report windows for database diagnostics: per-index fragmentation
' statistics, file sizes per database, and software versions seen at each location. Each shared
' function takes a source object, rejects Nothing, attaches it to a new report object, and wraps
' that report in a ReportWindow. It then replaces the window's grid columns with its own bound
' columns, makes the caller's window the owner, centres over the caller and shows the window.
' Nothing is kept between calls, so every call produces an independent report and window.
Imports System.Windows
Imports System.Windows.Data
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources.DatabaseResources
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.Database
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources.InternetResources
Imports Telerik.Windows.Controls

Namespace Reports
Public Class Database

#Region " Constants "

    Private Const REPORT_PAGE_FRAGMENTATION_PERCENTAGE As Double = 30
    Private Const REPORT_PAGE_COUNT As Integer = 200

#End Region

#Region " Methods "

    ''' <summary>
    ''' Opens the fragmentation report for one station database and returns its window, or Nothing
    ''' when no database is given.
    ''' </summary>
    Public Shared Function RunDatabaseFileStatsReport(ByVal parentElement As FrameworkElement,
                                                      ByVal stationDatabase As MyriadDatabase,
                                                      ByVal showAsDialog As Boolean) As ReportWindow

        ' A missing database yields no window at all, so callers must handle a Nothing result
        ' before using the return value.
        If stationDatabase Is Nothing Then Return Nothing

        ' The database is assigned before the report is passed to the window constructor, so the
        ' window receives a report that already knows its source.
        Dim report As DatabaseFileStatsReport = New DatabaseFileStatsReport()
        report.StationDatabase = stationDatabase
        Dim reportWindow As New ReportWindow(report)
        With reportWindow
            .IsPrintable = False
            ' Clearing first makes the grid show exactly the columns added below, whatever columns
            ' it held beforehand.
            .ResultsRadGrid.Columns.Clear()
            ' Star widths share the space left after the fixed columns: with 700 px of grid and
            ' 200 px fixed, the 500 px left splits 2:2:1, giving 200 px each to table and index
            ' name and 100 px to the recommendation.
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = TableNameText,
                                                                     .DataMemberBinding = New Binding("TableName"),
                                                                     .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = IndexNameText,
                                                                     .DataMemberBinding = New Binding("IndexName"),
                                                                     .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
            ' Each binding path is a property name looked up on the row objects at run time; a
            ' renamed property leaves the cell empty rather than failing at compile time.
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = FragmentationText,
                                                                     .DataMemberBinding = New Binding("FragmentationPercentage"),
                                                                     .Width = New GridViewLength(100)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = NumDataPagesText,
                                                                     .DataMemberBinding = New Binding("PageCount"),
                                                                     .Width = New GridViewLength(100)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = RecommendationText,
                                                                     .DataMemberBinding = New Binding("Recommendation"),
                                                                     .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})

            ' The owner is the element itself when it is a Window, otherwise the window hosting
            ' it; if neither exists, no owner is set and the report is a free-standing window.
            Dim parentWindow As Window = TryCast(parentElement, Window)
            If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
            If parentWindow IsNot Nothing Then .Owner = parentWindow
            HelperWpf.CenterOverElement(reportWindow, parentElement)
            ' ShowDialog blocks until the user closes the report, so in that case the returned
            ' window is already closed; Show returns at once with the window still open.
            If showAsDialog Then .ShowDialog() Else .Show()
        End With

        Return reportWindow

    End Function

    ''' <summary>
    ''' Opens the database files report for a SQL connection and returns its window, or Nothing when
    ''' no connection settings are given.
    ''' </summary>
    Public Shared Function RunDatabaseFilesInformationReport(ByVal parentElement As FrameworkElement,
                                                             ByVal connectionSettings As SqlConnectionSettings,
                                                             ByVal showAsDialog As Boolean) As ReportWindow

        If connectionSettings Is Nothing Then Return Nothing

        Dim report As DatabaseFilesInformationReport = New DatabaseFilesInformationReport()
        report.ConnectionSettings = connectionSettings
        Dim reportWindow As New ReportWindow(report)
        With reportWindow
            .IsPrintable = False
            .ResultsRadGrid.Columns.Clear()
            ' All three columns have fixed widths totalling 520 px, so widening the window adds
            ' empty space rather than stretching any column.
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = DatabaseNameText,
                                                                     .DataMemberBinding = New Binding("DatabaseName"),
                                                                     .Width = New GridViewLength(300)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = FileTypeText,
                                                                     .DataMemberBinding = New Binding("DatabaseFileTypeCaption"),
                                                                     .Width = New GridViewLength(120)})
            ' Sizes are bound through a preformatted caption and right-aligned so the numbers line
            ' up in the column.
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = SizeText,
                                                                     .DataMemberBinding = New Binding("SizeCaption"),
                                                                     .Width = New GridViewLength(100),
                                                                     .TextAlignment = TextAlignment.Right})

            Dim parentWindow As Window = TryCast(parentElement, Window)
            If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
            If parentWindow IsNot Nothing Then .Owner = parentWindow
            HelperWpf.CenterOverElement(reportWindow, parentElement)
            If showAsDialog Then .ShowDialog() Else .Show()
        End With

        Return reportWindow

    End Function

    ''' <summary>
    ''' Opens the software version summary for any database base object and returns its window, or
    ''' Nothing when no database is given.
    ''' </summary>
    Public Shared Function RunSoftwareVersionSummaryReport(ByVal parentElement As FrameworkElement,
                                                           ByVal database As MyriadDatabaseBase,
                                                           ByVal showAsDialog As Boolean) As ReportWindow

        If database Is Nothing Then Return Nothing

        Dim report As SoftwareVersionSummaryReport = New SoftwareVersionSummaryReport()
        report.MyriadDatabase = database
        ' The title is built from the database's description, so DatabaseDescription must be set
        ' on the database passed in.
        report.TitlePrefix = String.Format(My.Resources.AnalysisResources.SoftwareVersionSummaryReportForValueColonText, database.DatabaseDescription.Description)
        ' The notes text tells the reader the summary only covers software run in the last 30 days
        ' and points to the locations settings.
        report.NotesText = My.Resources.AnalysisResources.ThisReportOnlyShowsSoftwareRunInLast30DaysForMoreInformationSeeLocationsTabInDatabaseSettingsText
        Dim reportWindow As New ReportWindow(report)
        With reportWindow
            .IsPrintable = False
            .ResultsRadGrid.Columns.Clear()
            ' Widths are given explicitly in pixels, totalling 680 px, so these columns keep their
            ' size whatever the window width.
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = LocationNameText,
                                                                     .DataMemberBinding = New Binding("LocationName"),
                                                                     .Width = New GridViewLength(150, GridViewLengthUnitType.Pixel)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = NetworkNameText,
                                                                     .DataMemberBinding = New Binding("NetworkName"),
                                                                     .Width = New GridViewLength(150, GridViewLengthUnitType.Pixel)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = SoftwareText,
                                                                     .DataMemberBinding = New Binding("SoftwareSummary"),
                                                                     .Width = New GridViewLength(200, GridViewLengthUnitType.Pixel)})
            .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = My.Resources.DatabaseResources.VersionText,
                                                                     .DataMemberBinding = New Binding("VersionSummary"),
                                                                     .Width = New GridViewLength(180, GridViewLengthUnitType.Pixel)})
            ' Owner resolution and display follow the same rules as the other two reports, so a
            ' change to window handling needs to be made in all three places.
            Dim parentWindow As Window = TryCast(parentElement, Window)
            If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then parentWindow = Window.GetWindow(parentElement)
            If parentWindow IsNot Nothing Then .Owner = parentWindow
            HelperWpf.CenterOverElement(reportWindow, parentElement)
            If showAsDialog Then .ShowDialog() Else .Show()
        End With

        ' The caller receives the window object itself and can keep a reference to a non-modal
        ' report after this function returns.
        Return reportWindow

    End Function

#End Region

End Class
End Namespace
