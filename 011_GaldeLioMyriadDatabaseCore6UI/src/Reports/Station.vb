' Builds a station information report over the given database and hosts it in a ReportWindow whose
' Telerik grid gets columns bound to the report's row properties. The window is then attached to
' the parent's window where one can be found, centred over the parent and shown either modally or
' modelessly. The same window is returned to the caller.
Namespace Reports
Public Class Station

  Public Shared Function RunStationInformationReport(ByVal parentElement As System.Windows.FrameworkElement, _
                                                     ByVal database As MyriadDatabaseBase, _
                                                     ByVal showAsDialog As Boolean) As ReportWindow

    ' With no database there is nothing to report on, so no window is created and callers must
    ' expect Nothing.
    If database Is Nothing Then Return Nothing

    Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.Station.StationInformationReport With {.MyriadDatabase = database}

    report.TitlePrefix = My.Resources.DatabaseResources.StationInformationReportTitleText

    Dim reportWindow As New ReportWindow(report)

    With reportWindow

      .IsPrintable = False

      ' Both grids are emptied so that only the columns added below appear.
      .ResultsGrid.Columns.Clear()

      .ResultsRadGrid.Columns.Clear()

      ' Bindings use nested paths, so each row must expose a StationInfo object as well as the
      ' flat EnabledCaption, Information and FeaturesInformation properties.
      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.GeneralResources.IDText,
                                                                                       .DataMemberBinding = New System.Windows.Data.Binding("StationInfo.StationId"),
                                                                                       .Width = New Telerik.Windows.Controls.GridViewLength(60, Telerik.Windows.Controls.GridViewLengthUnitType.Pixel)})

      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.GeneralResources.StationNameText,
                                                                                       .DataMemberBinding = New System.Windows.Data.Binding("StationInfo.StationName"),
                                                                                       .Width = New Telerik.Windows.Controls.GridViewLength(1, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.GeneralResources.EnabledText,
                                                                                         .DataMemberBinding = New System.Windows.Data.Binding("EnabledCaption"),
                                                                                         .Width = New Telerik.Windows.Controls.GridViewLength(70)})

      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.DatabaseResources.StationTypeText,
                                                                                       .DataMemberBinding = New System.Windows.Data.Binding("StationInfo.StationType"),
                                                                                       .Width = New Telerik.Windows.Controls.GridViewLength(80)})

      ' Star columns share the leftover width 1:1:4 with Features, so 600 px of star space gives
      ' Name and Info 100 each and Features 400. Info never grows past 150.
      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.GeneralResources.InfoText,
                                                                                       .DataMemberBinding = New System.Windows.Data.Binding("Information"),
                                                                                       .MaxWidth = 150,
                                                                                       .Width = New Telerik.Windows.Controls.GridViewLength(1, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

      .ResultsRadGrid.Columns.Add(New Telerik.Windows.Controls.GridViewDataColumn With {.Header = My.Resources.GeneralResources.EnabledFeaturesText,
                                                                                       .DataMemberBinding = New System.Windows.Data.Binding("FeaturesInformation"),
                                                                                       .Width = New Telerik.Windows.Controls.GridViewLength(4, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

      ' A non-window parent is resolved to its hosting window. A detached element yields Nothing
      ' and the report is left unowned.
      Dim window As System.Windows.Window = TryCast(parentElement, System.Windows.Window)

      If window Is Nothing AndAlso parentElement IsNot Nothing Then

        window = System.Windows.Window.GetWindow(parentElement)

      End If

      ' Owning the report keeps it above the parent window, and WPF closes it when the owner
      ' closes.
      If window IsNot Nothing Then .Owner = window


      ' Centring uses the original element, not the resolved window, so the report sits over the
      ' calling control.
      HelperWpf.CenterOverElement(reportWindow, parentElement)

      ' ShowDialog blocks until the report closes, so in that mode the returned window is already
      ' closed. Show returns immediately with it open.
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
