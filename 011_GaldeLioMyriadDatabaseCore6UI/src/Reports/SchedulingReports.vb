' Opens three scheduling reports in a results window. Each shared function fills a report object
' from the given database, log and filter values, wraps it in a ReportWindow, and replaces the
' window's grid columns with ones bound to the report's row properties. It then ties the window to
' the caller's window, centres it over the caller and shows it modally or modelessly. The
' functions share no state, so each call builds an independent window.
Option Explicit On
Option Strict On

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports System.Windows
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Reports
Imports GaldeLio.MyriadDatabaseCore6.Reports.SchedulingReports
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports

Namespace Reports

	Public Class SchedulingReports

		''' <summary>
		''' Runs the Test Log Items Report
		''' </summary>
		Public Shared Function RunTestedLogItemsReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, item As LogItem,
													   showAsDialog As Boolean) As ReportWindow
			' A missing log yields Nothing before any window is created, so callers must handle a
			' Nothing result as well as a window.
			If scheduledLog Is Nothing Then Return Nothing

			' DirectCast throws InvalidCastException unless the database and log passed in are
			' really a MyriadDatabase and a MyriadLog, although the parameters accept the wider
			' base types.
			Dim report = New ItemTestedItemsReport(ItemTestedItemsReport.ReportTypeEnum.MediaItemsInLog) With {
				.MyriadDatabase = DirectCast(database, MyriadDatabase),
				.Log = DirectCast(scheduledLog, MyriadLog),
				.LogItem = item
			}

			report.TitlePrefix = String.Format("Considered/Tested Items Report for: {0}",
											   item.ToString)

			' The report object is handed to the window first; the column layout below is applied
			' to that window afterwards.
			Dim resultsWindow As New ReportWindow(report)
			With resultsWindow
				' Report does not have any results to print
				.IsPrintable = False

				' Both grids are cleared so that only the bound columns added next are shown, and
				' none left over from the window's own setup remain.
				.ResultsGrid.Columns.Clear()
				.ResultsRadGrid.Columns.Clear()

				' Media Id
				With .ResultsRadGrid.Columns
					' Each column binds by property name, so a name that does not match a property
					' of the report's row objects leaves that column blank rather than raising an
					' error.
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Media Id",
										 .DataMemberBinding = New System.Windows.Data.Binding("MediaId"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(80)})

					' Star widths divide whatever the fixed columns leave. Here 80 + 180 + 60 =
					' 320 units are fixed, so in a grid about 1020 wide the remaining 700 goes
					' about 200 to Title, 200 to Artist and 300 to Details.
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Title",
										 .DataMemberBinding = New System.Windows.Data.Binding("Title"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(2, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Artist",
										 .DataMemberBinding = New System.Windows.Data.Binding("Artist"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(2, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Rule",
										 .DataMemberBinding = New System.Windows.Data.Binding("RuleName"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(180)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Pass",
										 .DataMemberBinding = New System.Windows.Data.Binding("PassNumber"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(60)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Details",
										 .DataMemberBinding = New System.Windows.Data.Binding("Details"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(3, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})
				End With

				' An owner window is found either directly, when the caller passes a Window, or by
				' walking up from a control hosted inside one. A Nothing parent leaves the report
				' unowned.
				Dim parentWindow = TryCast(parentElement, Window)
				If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
					parentWindow = Window.GetWindow(parentElement)
				End If
				If parentWindow IsNot Nothing Then .Owner = parentWindow

				' Centring happens after the owner is set and before showing, so the window opens
				' already in place.
				HelperWpf.CenterOverElement(resultsWindow, parentElement)
				' ShowDialog blocks until the user closes the report, so in that mode the returned
				' window is already closed; Show returns at once with the window still open.
				If showAsDialog Then
					.ShowDialog()
				Else
					.Show()
				End If
			End With

			Return resultsWindow
		End Function

		''' <summary>
		''' Runs the Considered/Tested Items Report for a media item over the given date range.
		''' </summary>
		Public Shared Function RunMediaItemTestedReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, item As MyriadMediaEngineCore6.MediaItem,
														startDateLocal As DateTime, endDateLocal As DateTime, showAsDialog As Boolean) As ReportWindow
			If scheduledLog Is Nothing Then Return Nothing

			' This variant filters by a media item over a date range rather than by a single log
			' entry.
			Dim report = New ItemTestedItemsReport(ItemTestedItemsReport.ReportTypeEnum.MediaItemHours) With {
				.MyriadDatabase = DirectCast(database, MyriadDatabase),
				.Log = DirectCast(scheduledLog, MyriadLog),
				.MediaItem = item,
				.StartDateUtc = startDateLocal.ToUniversalTime,
				.EndDateUtc = endDateLocal.ToUniversalTime
			}
			report.TitlePrefix = String.Format("Considered/Tested Items Report for: {0}",
											   item.ToString)

			Dim resultsWindow As New ReportWindow(report)
			With resultsWindow
				' Report does not have any results to print
				.IsPrintable = False

				.ResultsGrid.Columns.Clear()
				.ResultsRadGrid.Columns.Clear()

				' Scheduled Hour
				With .ResultsRadGrid.Columns
					' Rows here are keyed by scheduled hour rather than media id, because the
					' report spans many hours.
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Scheduled Hour",
										 .DataMemberBinding = New System.Windows.Data.Binding("ScheduledHour"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(180)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Title",
										 .DataMemberBinding = New System.Windows.Data.Binding("Title"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(2, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Artist",
										 .DataMemberBinding = New System.Windows.Data.Binding("Artist"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(2, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Rule",
										 .DataMemberBinding = New System.Windows.Data.Binding("RuleName"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(180)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Pass",
										 .DataMemberBinding = New System.Windows.Data.Binding("PassNumber"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(60)})

					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Details",
										 .DataMemberBinding = New System.Windows.Data.Binding("Details"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(3, Telerik.Windows.Controls.GridViewLengthUnitType.Star)})
				End With

				Dim parentWindow = TryCast(parentElement, Window)
				If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
					parentWindow = Window.GetWindow(parentElement)
				End If
				If parentWindow IsNot Nothing Then .Owner = parentWindow

				HelperWpf.CenterOverElement(resultsWindow, parentElement)
				If showAsDialog Then
					.ShowDialog()
				Else
					.Show()
				End If
			End With

			Return resultsWindow
		End Function

		''' <summary>
		''' Runs the Top Rule Fails Per Hour Report
		''' </summary>
		Public Shared Function RunTopRuleFailsPerHourReport(parentElement As FrameworkElement, database As MyriadDatabaseBase, scheduledLog As ILog, itemType As MyriadItemTypes,
												  startDateLocal As DateTime, endDateLocal As DateTime, showAsDialog As Boolean) As ReportWindow
			If scheduledLog Is Nothing Then Return Nothing

			' Unlike the other two reports, this one takes the base database and log types
			' directly, so no cast is needed and any implementation can be passed.
			Dim report = New TopItemTestedItemsReport() With {
				.MyriadDatabase = database,
				.Log = scheduledLog,
				.ItemType = itemType,
				.StartDateUtc = startDateLocal.ToUniversalTime,
				.EndDateUtc = endDateLocal.ToUniversalTime
			}

			' The station name is optional. Without station info the title ends in "for " followed
			' by nothing; with it the name appears in single quotes, for example 'North'.
			Dim stationName = ""
			If scheduledLog.StationInfo IsNot Nothing Then
				stationName = String.Format("'{0}'", scheduledLog.StationInfo.StationName)
			End If
			' Formatting the item type enum inserts its member name into the title.
			report.TitlePrefix = String.Format("Top {0} rule fails per hour for {1}",
											   itemType, stationName)

			Dim resultsWindow As New ReportWindow(report)
			With resultsWindow
				' Report does not have any results to print
				.IsPrintable = False

				.ResultsGrid.Columns.Clear()
				.ResultsRadGrid.Columns.Clear()

				' Scheduled Hour
				With .ResultsRadGrid.Columns
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Scheduled Hour",
										 .DataMemberBinding = New System.Windows.Data.Binding("ScheduledHour"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(180)})

					' With no star column, this grid's fixed widths of 180 + 400 + 60 = 640 units
					' set its whole width.
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Rule",
										 .DataMemberBinding = New System.Windows.Data.Binding("RuleName"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(400)})

					' Each row reports how many times a rule rejected items in one scheduled hour,
					' bound to RejectedCount.
					.Add(New Telerik.Windows.Controls.GridViewDataColumn() With {.Header = "Count",
										 .DataMemberBinding = New System.Windows.Data.Binding("RejectedCount"),
										 .Width = New Telerik.Windows.Controls.GridViewLength(60)})
				End With

				Dim parentWindow = TryCast(parentElement, Window)
				If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
					parentWindow = Window.GetWindow(parentElement)
				End If
				If parentWindow IsNot Nothing Then .Owner = parentWindow

				HelperWpf.CenterOverElement(resultsWindow, parentElement)
				If showAsDialog Then
					.ShowDialog()
				Else
					.Show()
				End If
			End With

			' The caller gets the window so it can track or close a modeless report.
			Return resultsWindow
		End Function

	End Class
End Namespace
