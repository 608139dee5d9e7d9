' Builds, configures and opens a window that shows the most-played items report for a UTC date
' range. The one shared function fills a MostPlayedReport from the database and parameters and
' gives it a localized title. It replaces the window's grid columns with a fixed set, plus an
' attribute column when one is requested. It then attaches the window to the caller's window,
' centres it and shows it. It returns the window, or Nothing when no database is given.
Imports System.Windows
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.Reports.PlayLog
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Reports

  Public Class PlayLog
    Public Shared Function RunMostPlayedReport(parentElement As FrameworkElement, database As MyriadDatabase, params As MostPlayedReport.MostPlayedReportParams, startDateTimeUtc As Date, endDateTimeUtc As Date, showAsDialog As Boolean) As ReportWindow
      ' With no database, no window is created, so callers must allow for a Nothing result.
      If database Is Nothing Then
        Return Nothing
      End If

      Dim report = New MostPlayedReport With {.MyriadDatabase = database, .Params = params}
      report.StartDateUtc = startDateTimeUtc
      report.EndDateUtc = endDateTimeUtc

      Dim titlePrefix As String = ""
      ' If the station lookup finds nothing, the prefix stays empty. Otherwise a station named
      ' Main gives the quoted prefix 'Main'.
      Dim station = database.GetStationInfo(params.StationId)
      If station IsNot Nothing Then
        titlePrefix = $"'{station.StationName}'"
      End If

      ' The format arguments are, in order: the item limit, the item type's description and the
      ' quoted station prefix.
      report.TitlePrefix = String.Format(DatabaseResources.TopValueMostPlayedItemsReportColonText, params.MaxNumberOfItems, EnumFunctions.EnumDescription(params.ItemType), titlePrefix)
      Dim reportWindow As New ReportWindow(report)
      With reportWindow
        .ResultsRadGrid.IsFilteringAllowed = True
        ' Clearing removes any default columns. Each binding path below must match a property name
        ' on the report's result rows.
        .ResultsRadGrid.Columns.Clear()
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = "#", .DataMemberBinding = New System.Windows.Data.Binding("Position"), .Width = New GridViewLength(40, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = MediaResources.MediaIdText, .DataMemberBinding = New System.Windows.Data.Binding("MediaId"), .Width = New GridViewLength(80, GridViewLengthUnitType.Pixel)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = DatabaseResources.PlaysText, .DataMemberBinding = New System.Windows.Data.Binding("PlayCount"), .Width = New GridViewLength(70, GridViewLengthUnitType.Pixel), .TextAlignment = TextAlignment.Right})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = GeneralMediaResources.TitleText, .DataMemberBinding = New System.Windows.Data.Binding("ItemTitle"), .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = GeneralMediaResources.ArtistNameText, .DataMemberBinding = New System.Windows.Data.Binding("ArtistName"), .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
        .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = GeneralResources.CategoryText, .DataMemberBinding = New System.Windows.Data.Binding("CategoryName"), .Width = New GridViewLength(200, GridViewLengthUnitType.Pixel)})
        ' The attribute column is added only when an attribute type is given and it is not None.
        If params.AttributeType.HasValue AndAlso params.AttributeType.Value <> AttributeTypeInfo.AttributesTypeEnum.None Then
          .ResultsRadGrid.Columns.Add(New GridViewDataColumn With {.Header = EnumFunctions.EnumDescription(params.AttributeType.Value), .DataMemberBinding = New System.Windows.Data.Binding("AttributeName"), .Width = New GridViewLength(200, GridViewLengthUnitType.Pixel)})
        End If
        .IsPrintable = True
        ' The parent may be a window or an element inside one. GetWindow finds the hosting window,
        ' and without one the report window stays unowned.
        Dim owner = TryCast(parentElement, Window)
        If owner Is Nothing AndAlso parentElement IsNot Nothing Then
          owner = Window.GetWindow(parentElement)
        End If
        If owner IsNot Nothing Then
          .Owner = owner
        End If
        HelperWpf.CenterOverElement(reportWindow, parentElement)
        ' ShowDialog blocks until the user closes the window, so the returned window is already
        ' closed in that case. Show returns at once.
        If showAsDialog Then
          .ShowDialog()
        Else
          .Show()
        End If
      End With
      Return reportWindow
    End Function

  End Class

End Namespace
