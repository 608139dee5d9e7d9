' Builds and opens grid windows for three media reports: future moves, items that use a given
' media item, and media statistics. Each method returns Nothing when its data source is Nothing.
' Otherwise it creates a report object, sets its inputs and title prefix, and wraps it in a
' ReportWindow. It then replaces the grid's columns with bindings to row property names, attaches
' the window to the parent element's window, centres it over that element and shows it. The
' methods share no state, and each window is set up completely before it is shown.
Imports System.Windows
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports System.Net.NetworkInformation
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.Media
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data
Imports Telerik.Windows.Controls.GridView
Imports System.Windows.Data
Imports GaldeLio.Localisation

Namespace Reports
  ''' <summary>
  ''' Holds only shared methods, so each call builds an independent report and window.
  ''' </summary>
  Public Class Media

    ''' <summary>
    ''' Returns Nothing without opening a window when database is Nothing, so callers must check the
    ''' result. With showAsDialog the call blocks until the user closes the window, so the returned
    ''' window is already closed.
    ''' </summary>
    Public Shared Function RunMediaFutureMoves(parentElement As FrameworkElement, database As MyriadDatabase, params As MediaFutureMovesReport.MediaFutureMovesReportParams, showAsDialog As Boolean) As ReportWindow

      If database Is Nothing Then Return Nothing

      Dim report As New MediaFutureMovesReport
      report.MyriadDatabase = database
      report.Params = params

      ' The title stays empty unless a station id is given and its info is found. For a station
      ' named Main it becomes "'Main' -", which is then inserted into the resource format string.
      Dim title As String = ""
      If params.AttributesStationId IsNot Nothing Then
        ' Reading .Value is reached only after the IsNot Nothing check above, so the nullable id
        ' always has a value here.
        Dim info = database.GetStationInfo(params.AttributesStationId.Value)
        If info IsNot Nothing Then
          title = String.Format("'{0}' -", info.StationName)
        End If
      End If

      report.TitlePrefix = String.Format(DatabaseResources.FutureMovesReportValueColonText, title)

      Dim reportWindow As New ReportWindow(report)
      With reportWindow
        ' Only this report enables column filtering, and it is also the only one marked not
        ' printable.
        .ResultsRadGrid.IsFilteringAllowed = True
        ' Existing columns are removed so only the columns below appear. Each binding path names a
        ' property on the row objects; if a property is renamed, WPF binding leaves that column
        ' blank without raising an error.
        .ResultsRadGrid.Columns.Clear()

        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = MediaResources.MediaIdText, .DataMemberBinding = New Binding("MediaId"),
                                                                   .Width = New GridViewLength(80, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.StationText, .DataMemberBinding = New Binding("StationName"),
                                                                   .Width = New GridViewLength(120, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralMediaResources.TitleText, .DataMemberBinding = New Binding("ItemTitle"),
                                                                   .Width = New GridViewLength(120, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralMediaResources.ArtistNameText, .DataMemberBinding = New Binding("ArtistName"),
                                                                   .Width = New GridViewLength(120, GridViewLengthUnitType.Pixel)})
        ' Description and settings summary are the only star-sized columns, so they split the
        ' width left after the fixed pixel columns in a 2:3 ratio.
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.DescriptionText, .DataMemberBinding = New Binding("FutureMoveDescription"),
                                                                   .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = DatabaseResources.SettingsSummaryText, .DataMemberBinding = New Binding("FutureMoveSettingsSummary"),
                                                                   .Width = New GridViewLength(3, GridViewLengthUnitType.Star)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.MoveDateText, .DataMemberBinding = New Binding("MoveDateTimeLocalString"),
                                                                   .Width = New GridViewLength(120, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.MoveSchedCountText, .DataMemberBinding = New Binding("MovePlays"),
                                                                   .Width = New GridViewLength(80, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.StatusText, .DataMemberBinding = New Binding("Status"),
                                                                   .Width = New GridViewLength(80, GridViewLengthUnitType.Pixel)})

        ' Rows are grouped by MediaId in ascending order, and the groups open automatically, so a
        ' media item's moves appear together without extra clicks.
        Dim descriptor As New GroupDescriptor
        descriptor.Member = "MediaId"
        descriptor.SortDirection = ComponentModel.ListSortDirection.Ascending
        descriptor.DisplayContent = MediaResources.MediaIdText
        .ResultsRadGrid.GroupDescriptors.Add(descriptor)
        .ResultsRadGrid.AutoExpandGroups = True
        .IsPrintable = False

        ' The parent may be a Window or an element inside one, and Window.GetWindow finds the
        ' window that contains it. When parentElement is Nothing, no owner is set.
        Dim ownerWindow As Window = TryCast(parentElement, Window)
        If ownerWindow Is Nothing AndAlso parentElement IsNot Nothing Then ownerWindow = Window.GetWindow(parentElement)
        If ownerWindow IsNot Nothing Then .Owner = ownerWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        ' ShowDialog blocks until the window closes, while Show returns at once and leaves the
        ' window open.
        If showAsDialog Then
          .ShowDialog()
        Else
          .Show()
        End If
      End With

      Return reportWindow

    End Function

    ''' <summary>
    ''' mediaId is passed separately from media and is used both as a report input and in the title
    ''' format.
    ''' </summary>
    Public Shared Function RunMediaUsedByReportReport(parentElement As FrameworkElement, media As MyriadMedia, mediaId As Integer, showAsDialog As Boolean) As ReportWindow

      If media Is Nothing Then Return Nothing

      Dim report As New MediaUsedByReport
      report.Media = media
      report.MediaId = mediaId
      report.TitlePrefix = String.Format(DatabaseResources.MediaUsedByReportColonText, mediaId)

      Dim reportWindow As New ReportWindow(report)
      With reportWindow
        .IsPrintable = True
        ' Both grids have their columns cleared, but only ResultsRadGrid gets new ones.
        .ResultsGrid.Columns.Clear()
        .ResultsRadGrid.Columns.Clear()

        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = MediaResources.MediaIdText, .DataMemberBinding = New Binding("InUseByMediaId"),
                                                                   .Width = New GridViewLength(80, GridViewLengthUnitType.Pixel)})
        ' Title and reason are star-sized, so they split the width left after the 80-pixel id
        ' column in a 1:2 ratio.
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralMediaResources.TitleText, .DataMemberBinding = New Binding("InUseByMediaItemTitle"),
                                                                   .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.ReasonText, .DataMemberBinding = New Binding("InUseReason"),
                                                                   .Width = New GridViewLength(2, GridViewLengthUnitType.Star)})

        Dim ownerWindow As Window = TryCast(parentElement, Window)
        If ownerWindow Is Nothing AndAlso parentElement IsNot Nothing Then ownerWindow = Window.GetWindow(parentElement)
        If ownerWindow IsNot Nothing Then .Owner = ownerWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        If showAsDialog Then
          .ShowDialog()
        Else
          .Show()
        End If
      End With

      Return reportWindow

    End Function

    ''' <summary>
    ''' Has no showAsDialog parameter and always opens a window without blocking.
    ''' attributesStationId is passed straight to the report.
    ''' </summary>
    Public Shared Function RunMediaStatisticsReport(parentElement As FrameworkElement, media As MyriadMedia, attributesStationId As Integer) As ReportWindow

      If media Is Nothing Then Return Nothing

      Dim report As New MediaStatisticsReport
      report.Media = media
      report.AttributesStationId = attributesStationId
      report.TitlePrefix = DatabaseResources.MediaStatisticsReportText
      Dim reportWindow As New ReportWindow(report)
      With reportWindow
        .IsPrintable = True
        .ResultsGrid.Columns.Clear()
        .ResultsRadGrid.Columns.Clear()

        ' The generic column names FirstColumn, SecondColumn and ThirdColumn let each row hold any
        ' item and detail text. The widths are all fixed: 400 + 250 + 250 gives a 900-pixel grid,
        ' and the last two columns share the Details header.
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.ItemText, .DataMemberBinding = New Binding("FirstColumn"),
                                                                   .Width = New GridViewLength(400, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.DetailsText, .DataMemberBinding = New Binding("SecondColumn"),
                                                                   .Width = New GridViewLength(250, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = GeneralResources.DetailsText, .DataMemberBinding = New Binding("ThirdColumn"),
                                                                   .Width = New GridViewLength(250, GridViewLengthUnitType.Pixel)})

        Dim ownerWindow As Window = TryCast(parentElement, Window)
        If ownerWindow Is Nothing AndAlso parentElement IsNot Nothing Then ownerWindow = Window.GetWindow(parentElement)
        If ownerWindow IsNot Nothing Then .Owner = ownerWindow
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        ' Always calls Show, so the window returned to the caller is still open.
        .Show()
      End With

      Return reportWindow

    End Function

  End Class
End Namespace
