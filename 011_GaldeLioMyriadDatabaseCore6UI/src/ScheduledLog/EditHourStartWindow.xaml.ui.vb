' Fills the show-title dropdown from schedule storage the first time it opens, and runs the
' user-history query for the edited hour. The query result goes into HistoryItems, and its timing
' is sent to the window watcher. The dropdown is loaded only while ItemsSource is Nothing, so a
' failed read leaves it empty and the next opening tries again. The history report checks the
' viewing permission first, then disables the refresh button for the length of the query.
Option Strict On
Imports System.Diagnostics
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6

Namespace ScheduledLog
    Partial Public Class EditHourStartWindow
        Private Async Sub ShowTitleComboBox_DropDownOpened(sender As Object,
                                                           e As EventArgs) Handles ShowTitleComboBox.DropDownOpened
            If Me.ShowTitleComboBox.ItemsSource Is Nothing Then
                Dim t = Await Me._MyriadDatabase.ScheduleStorage.ReadClockShowTitlesAsync(Me._Log.StationId)
                ' A non-empty message means the read failed; a Nothing result makes the comparison
                ' false, so ItemsSource is set to Nothing and the next opening reads again.
                If t?.FailOrExceptionMessage() > "" Then
                    MessageBox.Show($"{t.FailOrExceptionMessage()}", GetApplicationTitle, MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
                Else
                    Me.ShowTitleComboBox.ItemsSource = t?.Result
                End If
            End If
        End Sub

        Private Async Sub RunUserHistoryReportAsync(showPreviousVersionHistory As Boolean)
            ' The report is blocked only when a current user exists and lacks the permission; with
            ' no current user it proceeds.
            If _DirectoryDatabase.CurrentUser IsNot Nothing AndAlso
               _DirectoryDatabase.CurrentUser.DirectoryPermissions.CanViewUserHistory = False Then
                MessageBox.Show(My.Resources.DatabaseResources.DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText,
                    GetApplicationTitle,
                    MessageBoxButton.OK,
                    MessageBoxImage.Exclamation)
                Return
            End If
            Dim w = Stopwatch.StartNew
#Region "Event Params"
            ' Hour created 10:15 local on the 8th: the search starts at 10:15 local on the 1st,
            ' converted to UTC, and ends at the next whole hour after now.
            Dim rp As New EventsSearchParams With {
                .ApplicationArea = New BrComboBoxItem With {.Key = 2004},
                .AffectedHourUtc =
                    RoundDownToHour(HourStart.HourStartDateTimeUtc),
                .StartDate = HourStart.CreatedDateTime.ToLocalTime.AddDays(-7).ToUniversalTime,
                .EndDate = RoundUpToHour(Date.Now).ToUniversalTime
            }
            ' The earlier-version history is matched by station name text; otherwise it is matched
            ' by the directory event station for the station id.
            If showPreviousVersionHistory Then
                rp.StationName = _Log.StationInfo.ToString
            Else
                rp.DatabaseStation = MyriadDatabase.GetDirectoryEventDatabaseStation(_Log.StationInfo.StationId)
            End If
#End Region
            Me.RefreshHistoryButton.IsEnabled = False
            Try
                Dim r = Await _DirectoryDatabase.ReadEventsDisplayAsync(rp, False)
                w.Stop()
                Me.HistoryItems = r
                Dim props As New Dictionary(Of String, String)
                Dim measures As New Dictionary(Of String, Double)
                w.Stop()
                ' The stopwatch was already stopped after the read, so the time covers only the
                ' query, not the bookkeeping.
                props.Add("TimeTaken", w.ElapsedMilliseconds.ToString)
                measures("HistoryItemsCount") = Me.HistoryItems.Count
                _WindowWatcher.TrackEvent("RunUserHistoryReport", props, measures)
            Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingHourStartHistoryFromUserHistoryDatabaseText, ex, False, True)
            Finally
                ' Runs on success and on failure, so the button never stays disabled.
                Me.RefreshHistoryButton.IsEnabled = True
            End Try
        End Sub
    End Class
End Namespace
