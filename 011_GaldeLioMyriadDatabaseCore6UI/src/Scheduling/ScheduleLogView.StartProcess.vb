' Runs the log operation chosen by ScheduleMode over the hour range held in Params:
' auto-scheduling, unscheduling, advert scheduling or re-import, advert removal, log refresh, or
' sending logs to station exports. Shared checks run first, then one Select Case branch does the
' work. Each branch sets its own in-progress flag and raises
' StartProcessCommand.RaiseCanExecuteChanged and the IsBusy notification, so bound UI follows the
' busy state. Progress items are placed on the Params task objects and passed down to the worker
' classes, so the view can show their progress. At the end, every one of those progress items is
' cleared.
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI.Reports
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Scheduling
  Partial Public Class ScheduleLogView
    Inherits UserControl

#Region "Schedule/Import Log"

    ''' <summary>
    ''' Async Sub so the command can start it without waiting. Each Await returns to the caller's
    ''' context, so flag changes, events and message boxes stay on the UI thread. Every early Return
    ''' happens before any work is started.
    ''' </summary>
    Private Async Sub StartProcessAsync()

      ' With no database object none of the modes can run, so the method stops before reading
      ' station info or the log.
      If MyriadDatabase Is Nothing Then
        ___BRDebug.ExitMethod("Cannot Schedule/Import hours, no Database object")
        Return
      End If

      Dim StationInfo = StationInfoViewModel.Model
      If _Log Is Nothing Then
        ___BRDebug.ExitMethod("Cannot Schedule/Import hours, no Log object")
        Return
      End If

      ' Clock assignments are needed only when there is no parent station (or no station info) and
      ' hours cannot come from a log import, either because import is off or because the import
      ' priority takes all hours from clock assignments. For example, a station whose
      ' ParentStationId has a value skips this whole block.
      If (StationInfo Is Nothing OrElse Not StationInfo.ParentStationId.HasValue) AndAlso (Not _Log.StationSettings.MainLogs.IsImportEnabled OrElse _Log.StationSettings.LogImport.Priority = StationSettings.LogImportPriorityEnum.AllHoursFromClockAssignments) Then
        If StationInfo Is Nothing Then
          ___BRDebug.ExitMethod("Cannot Schedule/Import hours, no Station Info object")
          Return
        End If
        ' The block stops here if the family station has no clock assignment set or the set is
        ' empty. The user is told to assign clocks or enable log import.
        Dim CA = Await MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(0, StationInfo.FamilyStationId, False)
        If CA Is Nothing OrElse CA.ClockAssignmentItems.Count = 0 Then
          MessageBox.Show(String.Format(DatabaseResources.YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanScheduleText, vbCrLf), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          ___BRDebug.ExitMethod("Log Import disabled, no Clock Assignments")
          Return
        End If
      End If

      ' The station export entitlement check runs only when the pro options are shown and the
      ' exports task is ticked. A failed check aborts every mode, not only Schedule.
      If ShowScheduleProOptions AndAlso Params.StationExportsTask.IsActive Then
        Dim Result = Await _MyriadDatabase.CheckStationExportFormatsEntitlementsAsync(StationId)
        If Not CommonMethods.IsSuccess(Result) Then
          ' Only in Schedule mode is the exports task unticked, so a retry schedules without
          ' exports. The message uses the failure text, or an empty string when the result is
          ' Nothing.
          If ScheduleMode = ScheduleLogViewModeEnum.Schedule Then Params.StationExportsTask.IsActive = False

          MessageBox.Show(If(Result?.FailOrExceptionMessage(), ""), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Return
        End If
      End If

      ' p holds Params once, and the rest of the method works through p.
      Dim p = Params ' Don't allow to delay the property fetching if doing Broadcast checks

      ' NumberHours is the range rounded up to whole hours. For example, 09:00 to 11:30 is 2.5
      ' hours and is sent as 3.
      MetricsWatcher.TrackEvent("StartProcess", New Dictionary(Of String, String) From {
          {"ScheduleMode", ScheduleMode.ToString}},
        New Dictionary(Of String, Double) From {
          {"NumberHours", Math.Ceiling((p.EndDateTimeUtc - p.StartDateTimeUtc).TotalHours)}})

      Select Case ScheduleMode
        Case ScheduleLogViewModeEnum.Schedule
          ' The WaitCursor is handed into the scheduling params. DisableCursorOverride is set on
          ' it before an error is reported.
          Using WaitCursor As New WaitCursor(Me)
            Try
              ' The flag is set before the command and IsBusy notifications so that they see the
              ' new state. The Finally block clears it again on every exit from this Try.
              _SchedulingInProgress = True
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))

              ' The scheduler gets PromptForClockSettingsAsync as a callback it can call during
              ' the run.
              Dim AutoScheduler As New AutoSchedule(MyriadDatabase, StationInfo.StationId, AddressOf DbCoreUIShared.PromptForClockSettingsAsync)
              Dim ScheduleParams As New AutoSchedule.AutoScheduleParams(Me, p.StartDateTimeUtc, p.EndDateTimeUtc, ScheduleReasonEnum.Analyse, _Log.QaeState, WaitCursor) With {
                 .DayHourRestrictions = Params.DayHourRestrictions, ' Only allow Params to Hold/Set DayHourRestrictions so that the Properties won't get run twice
                 .CurrentUser = CurrentUser,
                 .SilentMode = False,
                 .AppCallback = _AppCallback}
              ' The progress item is stored on the Params task and also given to the scheduler, so
              ' the task's progress shows what the scheduler reports.
              p.CreateScheduleTask.Progress = New ProgressItem(DatabaseResources.SchedulingEllipsisText)
              ScheduleParams.CreateScheduleTemplateProgress = p.CreateScheduleTask.Progress
              ' The scheduler uses a copy of the song category order. An active category with no
              ' progress item gets a Loading item. Any category that has a progress item, active
              ' or not, is reset to 0.
              If p.ScheduleSongsTask.IsActive Then
                ScheduleParams.SongCategoryScheduleOrder = p.SongCategories.ToList
                For Each Category In ScheduleParams.SongCategoryScheduleOrder
                  If Category.IsActive AndAlso Category.Progress Is Nothing Then Category.Progress = New ProgressItem(GeneralResources.LoadingEllipsisText)
                  If Category.Progress IsNot Nothing Then Category.Progress.Progress = 0
                Next
              Else
                ' When the songs task is off, song scheduling is skipped entirely rather than run
                ' with an empty category list.
                ScheduleParams.BypassSongScheduling = True
              End If
              ' Link categories follow the same rules as song categories: the order is copied,
              ' active ones without progress get a Loading item, and existing progress is reset to
              ' 0.
              If p.ScheduleLinksTask.IsActive Then
                ScheduleParams.LinkCategoryScheduleOrder = p.LinkCategories.ToList
                For Each Category In ScheduleParams.LinkCategoryScheduleOrder
                  If Category.IsActive AndAlso Category.Progress Is Nothing Then Category.Progress = New ProgressItem(GeneralResources.LoadingEllipsisText)
                  If Category.Progress IsNot Nothing Then Category.Progress.Progress = 0
                Next
              Else
                ScheduleParams.BypassLinkScheduling = True
              End If

              ' A ticked adverts task forces an advert merge and reports through its own progress
              ' item. An unticked task turns off both the tried and the forced merge.
              If p.ScheduleAdvertsTask.IsActive Then
                p.ScheduleAdvertsTask.Progress = New ProgressItem(GeneralResources.LoadingEllipsisText)
                ScheduleParams.MergeAdvertsProgress = p.ScheduleAdvertsTask.Progress
                ScheduleParams.ForceAdvertMerge = True
              Else
                ScheduleParams.TryAdvertMerge = False
                ScheduleParams.ForceAdvertMerge = False
              End If

              If ShowScheduleProOptions AndAlso p.StationExportsTask.IsActive Then
                ' Only active station exports are added to the send order, in the order Params
                ' lists them.
                ScheduleParams.SendToStationExportsOrder = New List(Of ScheduleLogParams.StationExportsDisplayTask)
                p.StationExportsTask.Progress = New ProgressItem(DatabaseResources.ReadingLogItemsEllipsisText)
                ScheduleParams.StationExportsProgress = p.StationExportsTask.Progress

                If HasItems(Of ScheduleLogParams.StationExportsDisplayTask)(Me.Params.StationExports) Then
                  For Each StationExport In Me.Params.StationExports
                    If StationExport.IsActive Then
                      ScheduleParams.SendToStationExportsOrder.Add(StationExport)
                      If StationExport.Progress Is Nothing Then StationExport.Progress = New ProgressItem(GeneralResources.LoadingEllipsisText)
                      If StationExport.Progress IsNot Nothing Then StationExport.Progress.Progress = 0
                    End If
                  Next
                End If

                ' Exports are sent only if at least one was active. A ticked task with no active
                ' exports therefore sends nothing.
                ScheduleParams.SendToStationExports = ScheduleParams.SendToStationExportsOrder.Count > 0
              Else
                ScheduleParams.SendToStationExports = False
              End If

              ' InitialiseCancellation supplies the token for this run.
              Dim CancelToken = InitialiseCancellation()
              'Task runs scheduling
              Dim ScheduleResult = Await System.Threading.Tasks.Task.Run(Function() AutoScheduler.AutoScheduleLogAsync(ScheduleParams, CancelToken))

              ' The warnings report and the log view open only after a successful run. Both use
              ' the FirstHourUtc and LastHourUtc held in ScheduleParams.
              If ScheduleResult.SchedulingResult Then
                If p.ShowWarningsTask.IsVisible AndAlso p.ShowWarningsTask.IsActive Then
                  Dim report = Reports.ScheduledLog.RunScheduleWarningsReport(Application.Current.MainWindow, Log, ScheduleParams.FirstHourUtc, ScheduleParams.LastHourUtc, False)
                  If report IsNot Nothing Then report.OpenReportItemDelegate = AppCallback?.OpenReportItemDelegate
                End If
                If p.ShowScheduledLogTask.IsVisible AndAlso p.ShowScheduledLogTask.IsActive Then
                  ' The log view is asked to open at the first scheduled hour.
                  RaiseEvent DisplayLogView(Application.Current.MainWindow, New IViewTileLogEditable.DisplayLogViewEventArgs(MyriadDatabase, StationId, ScheduleParams.FirstHourUtc))
                End If
              End If
            Catch ex As Exception
              ' The cursor override is turned off before the error is reported.
              WaitCursor.DisableCursorOverride = True
              ___BRDebug.ReportError(ex.Message, ex, False)
            Finally
              ' In this mode the date display refresh and ProcessFinished are in Finally, so they
              ' also run after a failed or thrown run.
              UpdateDateDisplay(True)
              RaiseEvent ProcessFinished(Me, EventArgs.Empty)
              _SchedulingInProgress = False
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))
            End Try
          End Using
        Case ScheduleLogViewModeEnum.UnSchedule
          ' The confirmation defaults to No. Answering No returns before any flag is set.
          If MessageBox.Show(String.Format(DatabaseResources.AreYouSureYouWantToRemoveScheduleFromStartToEndQuestionText, ToLongDateTimeString(Params.StartDateTimeUtc.ToLocalTime), ToLongDateTimeString(Params.EndDateTimeUtc.ToLocalTime)), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return

          ' RemoveAll stays True when the remove-all task is ticked. Otherwise it stays True only
          ' when both the songs and links tasks are ticked and every category in both lists is
          ' active. For example, all song categories active but links unticked gives False.
          Dim RemoveAll = True
          If Not p.RemoveAllItemsTask.IsActive Then
            If p.ScheduleSongsTask.IsActive Then
              If p.SongCategories.Any(Function(c) Not c.IsActive) Then RemoveAll = False
            Else
              RemoveAll = False
            End If

            If p.ScheduleLinksTask.IsActive Then
              If p.LinkCategories.Any(Function(c) Not c.IsActive) Then RemoveAll = False
            Else
              RemoveAll = False
            End If
          End If
          ' Edited hours are checked only for a full removal. Hours excluded by the day/hour
          ' restrictions are skipped. A No on any warning aborts before anything is removed.
          If RemoveAll Then
            Dim HourStartItems = Await _Log.ReadHourStartItemsAsync(Params.StartDateTimeUtc, Params.EndDateTimeUtc, Nothing, False)
            If HourStartItems IsNot Nothing Then
              For Each HourStartItem In HourStartItems
                If Not Params.IsHourRestricted(HourStartItem.HourStartDateTimeUtc) AndAlso HourStartItem.IsEdited Then
                  If MessageBox.Show(String.Format(DatabaseResources.WarningHourValueHasBeenEditedAreYouSureYouWantToContinueQuestionText, HourStartItem.HourStartDateTimeUtc.ToLocalTime, HourStartItem.ShowName), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
                End If
              Next
            End If
          End If

          Using WaitCursor As New WaitCursor(Me)
            Try
              _RemovingInProgress = True
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))

              ' This branch awaits the unscheduler directly, with no Task.Run, unlike the Schedule
              ' branch.
              Dim UnScheduler As New UnScheduler(MyriadDatabase, StationInfo.StationId, CurrentUser)
              Dim UnScheduleParams = New UnScheduleParams(Me, p.StartDateTimeUtc, p.EndDateTimeUtc, ScheduleReasonEnum.Analyse, WaitCursor) With {
                 .SilentMode = False,
                 .AppCallback = _AppCallback,
                 .DayHourRestrictions = Params.DayHourRestrictions,
                 .Progress = New ProgressClass(DatabaseResources.UnSchedulingText)}
              ' FirstOrDefault may give Nothing, which is why each later use of this item is
              ' null-checked.
              Dim ActionProgressItem = UnScheduleParams.Progress.Actions.FirstOrDefault

              ' When not removing everything, the attribute numbers of the active song and link
              ' categories are listed for removal. All those categories share the one action
              ' progress item.
              UnScheduleParams.RemoveAllItems = p.RemoveAllItemsTask.IsActive
              If Not UnScheduleParams.RemoveAllItems Then
                If p.ScheduleSongsTask.IsActive Then
                  UnScheduleParams.SongCategoriesToUnSchedule = New List(Of Integer)
                  For Each Category In p.SongCategories.Where(Function(c) c.IsActive).ToList
                    UnScheduleParams.SongCategoriesToUnSchedule.Add(Category.StationAttribute.AttributeNumber)
                    Category.Progress = ActionProgressItem
                    If Category.Progress IsNot Nothing Then Category.Progress.Progress = 0
                  Next
                End If
                If p.ScheduleLinksTask.IsActive Then
                  UnScheduleParams.LinkCategoriesToUnSchedule = New List(Of Integer)
                  For Each Category In p.LinkCategories.Where(Function(c) c.IsActive).ToList
                    UnScheduleParams.LinkCategoriesToUnSchedule.Add(Category.StationAttribute.AttributeNumber)
                    Category.Progress = ActionProgressItem
                    If Category.Progress IsNot Nothing Then Category.Progress.Progress = 0
                  Next
                End If
              End If
              ' Adverts are added to the removal only for a partial removal, and only when the
              ' adverts task is ticked.
              If Not RemoveAll Then
                UnScheduleParams.RemoveAllItems = False
                If p.ScheduleAdvertsTask.IsActive Then
                  UnScheduleParams.RemoveAdverts = True
                  p.ScheduleAdvertsTask.Progress = ActionProgressItem
                End If
              End If

              Dim Result = Await UnScheduler.UnScheduleAsync(UnScheduleParams)

              ' The date display refresh and ProcessFinished sit inside Try here, so an exception
              ' from UnScheduleAsync skips them.
              UpdateDateDisplay(True)
              RaiseEvent ProcessFinished(Me, EventArgs.Empty)
              If Result.UnSchedulingResult Then
                ' The cursor override is turned off before the success message is shown.
                WaitCursor.DisableCursorOverride = True
                MessageBox.Show(DatabaseResources.YourHoursHaveBeenUnscheduledUsingSelectedOptionsText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
              End If
            Catch ex As Exception
              WaitCursor.DisableCursorOverride = True
              ___BRDebug.ReportError(SchedulingResources.UnschedulingItemsFromScheduledLogErrorText, ex, False)
            Finally
              _RemovingInProgress = False
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))
            End Try
          End Using
        Case ScheduleLogViewModeEnum.ScheduleAdverts
          ' When adverts are scheduled rather than imported, the range is widened to whole local
          ' days and written back to Params before the user confirms.
          If _Log.StationSettings.Scheduling.ScheduleAdverts Then
            ' Worked example: a start of 14:30 local becomes 00:00 local that day, and an end of
            ' 09:00 local becomes 23:59:59 local of its day. Both values are converted back to
            ' UTC.
            Params.StartDateTimeUtc = Params.StartDateTimeUtc.ToLocalTime.Date.ToUniversalTime
            Params.EndDateTimeUtc = Params.EndDateTimeUtc.ToLocalTime.Date.AddDays(1).AddSeconds(-1).ToUniversalTime
            If MessageBox.Show(String.Format(SchedulingResources.AreYouSureYouWantToGenerateAdvertLogsForStartToEndThenRegenerateNewAdvertLogsForRangeAboveReMergeQuestionText, vbLf, ToShortDateTimeString(Params.StartDateTimeUtc.ToLocalTime), ToShortDateTimeString(Params.EndDateTimeUtc.ToLocalTime)), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
          Else
            ' In import mode the range is left as is. The prompt warns that existing unplayed
            ' breaks will be removed.
            If MessageBox.Show(String.Format(SchedulingResources.AreYouSureYouWantToReImportAdvertLogsForHoursDaysSpecifiedThisWillRemoveAnyExistingUnPlayedBreaksQuestionText, vbLf), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
          End If

          Using WaitCursor As New WaitCursor(Me)
            Dim ProgressClass As ProgressClass = Nothing
            Try

              _ScheduleAdvertsInProgress = True
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))

              ' A docked progress bar is used only if AppCallback supplies one. Its caption names
              ' scheduling or importing, to match the path taken below.
              ProgressClass = AppCallback?.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Standard)
              If ProgressClass IsNot Nothing Then
                ProgressClass.MultiLineCaption = If(_Log.StationSettings.Scheduling.ScheduleAdverts, ItemTypeResources.SchedulingAdvertsText, SchedulingResources.ImportingAdvertLogsText)
                ProgressClass.ShowSuccess = True
                ProgressClass.AddAction(DatabaseResources.InitialisingEllipsisText)
                AppCallback.DisplayDockedProgressBar(Me, ProgressClass)
              End If

              ' The task shows the docked bar's first action, which is the Initialising action
              ' just added. Without a docked bar, a standalone item is used.
              p.ScheduleAdvertsTask.Progress = If(ProgressClass?.Actions.First, New ProgressItem(DatabaseResources.InitialisingEllipsisText))

              Dim AdvertsMerged = False
              If _Log.StationSettings.Scheduling.ScheduleAdverts Then

                Dim AdvertSchedulingParams As New AdvertScheduleParams(p.StartDateTimeUtc, p.EndDateTimeUtc, _Log.StationId, ScheduleReasonEnum.Analyse)

                ' For a range starting today, the advert lock time may be moved earlier so that
                ' recent hours with unmerged adverts can be scheduled.
                If AdvertSchedulingParams.AdvertsLockedBeforeDateTimeUtc > DateTime.MinValue AndAlso p.StartDateTimeUtc.ToLocalTime.Date = DateTime.Now.Date Then
                  Dim HourStartItems = Await _Log.ReadHourStartItemsAsync(DateTime.Now.Date.ToUniversalTime, DateTime.Now.Date.AddHours(DateTime.Now.Hour).ToUniversalTime, Nothing, False)
                  If HourStartItems IsNot Nothing Then
                    ' The hours run from local midnight up to the current hour and are reversed so
                    ' the loop walks back from the latest. The walk stops at the first hour whose
                    ' adverts are merged.
                    HourStartItems.Reverse()
                    For Each HourStartItem In HourStartItems
                      If HourStartItem.AdvertsMerged Then Exit For
                      ' Each earlier unmerged hour moves the lock to one second before that hour.
                      ' Example: lock at 10:00, hours 09:00 and 08:00 unmerged, 07:00 merged: the
                      ' lock ends at 07:59:59.
                      If HourStartItem.HourStartDateTimeUtc < AdvertSchedulingParams.AdvertsLockedBeforeDateTimeUtc Then AdvertSchedulingParams.AdvertsLockedBeforeDateTimeUtc = HourStartItem.HourStartDateTimeUtc.AddSeconds(-1)
                    Next
                  End If
                End If

                Dim CancelToken = InitialiseCancellation()

                ' The task's progress item serves as both the current and the single progress of
                ' the scheduler.
                Dim AdvertScheduler As IAdvertScheduler = New AdvertScheduler(_Log.MyriadDatabase, AdvertSchedulingParams) With {.CurrentProgress = p.ScheduleAdvertsTask.Progress, .SingleProgress = p.ScheduleAdvertsTask.Progress}
                Dim Result = Await AdvertScheduler.ScheduleAdvertsAsync(CancelToken)
                If CommonMethods.IsSuccess(Result) Then AdvertsMerged = True
              Else
                ' The import path merges advert logs for the range and reports progress to the
                ' docked bar, if there is one.
                Dim Result = Await _Log.MergeAdvertLogAsync(New MyriadLog.MergeAdvertLogsParams(p.StartDateTimeUtc, p.EndDateTimeUtc, True, CurrentUser, ScheduleReasonEnum.Analyse), MyriadLog.ImportLogReportingEnum.ReportAdvertLogProgress, ProgressClass)
                If Result.Success Then AdvertsMerged = True
              End If
              ' The cancellation source is cleared once either advert path has finished without
              ' throwing.
              _Cts = Nothing

              ' The warnings report and the log view follow only a successful schedule or merge.
              ' Both use the range held in p.
              If AdvertsMerged Then
                If p.ShowWarningsTask.IsVisible AndAlso p.ShowWarningsTask.IsActive Then
                  Dim report = Reports.ScheduledLog.RunScheduleWarningsReport(Application.Current.MainWindow, Log, p.StartDateTimeUtc, p.EndDateTimeUtc, False)
                  If report IsNot Nothing Then report.OpenReportItemDelegate = AppCallback?.OpenReportItemDelegate
                End If
                If p.ShowScheduledLogTask.IsVisible AndAlso p.ShowScheduledLogTask.IsActive Then
                  RaiseEvent DisplayLogView(Application.Current.MainWindow, (New IViewTileLogEditable.DisplayLogViewEventArgs(MyriadDatabase, StationId, p.StartDateTimeUtc)))
                End If
              End If

              UpdateDateDisplay(True)
              RaiseEvent ProcessFinished(Me, EventArgs.Empty)

            Catch ex As Exception
              WaitCursor.DisableCursorOverride = True
              ___BRDebug.ReportError(SchedulingResources.GeneratingAdvertLogsErrorText, ex, False)
            Finally
              ' The docked bar is released in Finally, so it is released even after an error.
              If ProgressClass IsNot Nothing Then AppCallback.ReleaseDockedProgressBar(Me, ProgressClass)
              _ScheduleAdvertsInProgress = False
              StartProcessCommand.RaiseCanExecuteChanged()
              NotifyPropertyChanged(NameOf(IsBusy))
            End Try
          End Using
        Case ScheduleLogViewModeEnum.RemoveAdverts
          ' Defaults to No, and returns before any flag is set.
          If MessageBox.Show(DatabaseResources.AreYouSureYouWantToRemoveAllAdvertsFromUnplayedBreaksForSpecifiedHoursQuestionText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return

          Try
            _RemoveAdvertsInProgress = True
            StartProcessCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged(NameOf(IsBusy))

            ' This ProgressClass is local and not docked. Only its first action is shown, through
            ' the adverts task.
            Dim ProgressClass As New ProgressClass(DatabaseResources.RemovingAdvertsText)
            p.ScheduleAdvertsTask.Progress = ProgressClass.Actions.First
            Dim Result = Await _Log.RemoveAdvertsAsync(New MyriadLog.RemoveAdvertsParams(p.StartDateTimeUtc, p.EndDateTimeUtc, False, CurrentUser, ScheduleReasonEnum.Analyse), p.ScheduleAdvertsTask.Progress, False)
            ' The success message appears only on success. The date display refresh and
            ' ProcessFinished still run after a failed, non-throwing removal.
            If Result.Success Then MessageBox.Show(DatabaseResources.YourAdvertsHaveBeenRemovedUsingSelectedOptionsText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)

            UpdateDateDisplay(True)
            RaiseEvent ProcessFinished(Me, EventArgs.Empty)

          Catch ex As Exception
            ___BRDebug.ReportError(SchedulingResources.RemovingAdvertLogsErrorText, ex, False)
          Finally
            _RemoveAdvertsInProgress = False
            StartProcessCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged(NameOf(IsBusy))
          End Try
        Case ScheduleLogViewModeEnum.Refresh
          If MessageBox.Show(DatabaseResources.AreYouSureYouWantToUpdateAllTitlingCategorisationInfoInLogFromTheirMediaItemsForSpecifiedHoursQuestionText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return

          ' Unlike the other branches, the busy flag and notifications are set before the Try. The
          ' Finally that clears them still covers everything from here on.
          _RefreshLogInProgress = True
          StartProcessCommand.RaiseCanExecuteChanged()
          NotifyPropertyChanged(NameOf(IsBusy))
          Try
            Using WaitCursor As New WaitCursor(Me)

              Dim CancelToken = InitialiseCancellation()

              p.RefreshLogTask.Progress = New ProgressItem(DatabaseResources.ReadingLogItemsEllipsisText)

              ' The refresh covers all of the station's audio item attributes. Song categories are
              ' those of type Unknown, and link categories are those of type Link, both reduced to
              ' their attribute numbers.
              Dim StationAttributeIds = MyriadDatabase.GetStationAttributesId(_StationInfoViewModel.Model.StationId)
              Dim LogRefreshParams As New LogRefreshParams With {
                  .FirstHourUtc = Me.Params.StartDateTimeUtc,
                  .LastHourUtc = Me.Params.EndDateTimeUtc,
                  .Progress = p.RefreshLogTask.Progress,
                  .DayHourRestrictions = Params.DayHourRestrictions,
                  .SongCategories = MyriadDatabase.GetStationAttributes(StationAttributeIds, MediaItemTypes.Unknown, AttributeTypeInfo.AttributesTypeEnum.AudioItems, True).Select(Function(a As MyriadMediaEngineCore6.StationAttribute) a.AttributeNumber).ToList,
                  .LinkCategories = MyriadDatabase.GetStationAttributes(StationAttributeIds, MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.AudioItems, True).Select(Function(a As MyriadMediaEngineCore6.StationAttribute) a.AttributeNumber).ToList,
                  .AppCallback = AppCallback
                  }

              ' The WaitCursor is disposed once the refresh finishes, before the warnings report
              ' opens.
              Await (New LogRefresher(MyriadDatabase, _StationInfoViewModel.Model.StationId, CurrentUser).RefreshLogAsync(LogRefreshParams, CancelToken))
            End Using

            If p.ShowWarningsTask.IsVisible AndAlso p.ShowWarningsTask.IsActive Then
              Dim report = Reports.ScheduledLog.RunScheduleWarningsReport(Application.Current.MainWindow, Log, Me.Params.StartDateTimeUtc, Me.Params.EndDateTimeUtc, False)
              If report IsNot Nothing Then report.OpenReportItemDelegate = AppCallback?.OpenReportItemDelegate
            End If
            RaiseEvent ProcessFinished(Me, EventArgs.Empty)
          Catch Ex As Exception
            ___BRDebug.ReportError(DatabaseResources.RefreshingLogErrorText, Ex, False)
          Finally
            _Cts = Nothing
            _RefreshLogInProgress = False
            StartProcessCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged(NameOf(IsBusy))
            ' IsCancellable is also re-notified here, after _Cts has been cleared.
            NotifyPropertyChanged(NameOf(IsCancellable))
          End Try

        Case ScheduleLogViewModeEnum.SendToPlayout
          Try

            _SendToPlayoutInProgress = True
            StartProcessCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged(NameOf(IsBusy))

            Using WaitCursor As New WaitCursor(Me)

              Dim CancelToken = InitialiseCancellation()

              p.StationExportsTask.Progress = New ProgressItem(DatabaseResources.ReadingLogItemsEllipsisText)

              ' Complete becomes True if any active export succeeds, so the success message can
              ' show even when other exports failed.
              Dim Complete As New BooleanResult(False)
              Dim StationExporter = New StationExporter(MyriadDatabase, StationInfoViewModel.Model)
              Dim SendParams As New SendToStationExportsParams

              SendParams.ReadLogProgress = p.StationExportsTask.Progress

              SendParams.StartDateUtc = Params.StartDateTimeUtc
              SendParams.EndDateUtc = Params.EndDateTimeUtc
              ' When there are no station exports, nothing is sent and ProcessFinished is not
              ' raised.
              If HasItems(Of ScheduleLogParams.StationExportsDisplayTask)(Me.Params.StationExports) Then
                SendParams.Stations = New List(Of ScheduleLogParams.StationExportsDisplayTask)
                For Each StationExport In Me.Params.StationExports
                  ' Every export is added to Stations, but only active ones get a new Sending
                  ' progress item.
                  If StationExport.IsActive Then StationExport.Progress = New ProgressItem(String.Format(GeneralResources.SendingToValueText, StationExport.Settings.Description))
                  SendParams.Stations.Add(StationExport)
                Next

                Dim NumberLogs = Await StationExporter.SendToStationExportsAsync(SendParams, CancelToken)
                ' A Nothing result means the export process itself did not return. In that case no
                ' per-export results are read.
                If NumberLogs Is Nothing Then
                  WaitCursor.DisableCursorOverride = True
                  MessageBox.Show(DatabaseResources.ProcessThatSendsLogsToStationExportsDidNotReturnCorrectlyText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                  Dim Failures As String = ""
                  For Each StationExport In SendParams.Stations
                    If StationExport.IsActive Then
                      If CommonMethods.IsSuccess(StationExport.ExportResult) Then
                        Complete.Result = True
                      Else
                        ' Each failed active export adds a line of its description and failure
                        ' message.
                        Failures &= $"{StationExport.Settings.Description}: {StationExport?.ExportResult?.FailOrExceptionMessage}{Environment.NewLine}"
                      End If
                    End If
                  Next
                  ' Any non-empty text compares greater than an empty string, so this is true when
                  ' at least one export failed. The failure and success messages can both appear.
                  If Failures > "" Then
                    WaitCursor.DisableCursorOverride = True
                    MessageBox.Show(String.Format(DatabaseResources.FollowingStationExportsFailedValueText, System.Environment.NewLine, Failures), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                  End If
                  If Complete.Result Then
                    WaitCursor.DisableCursorOverride = True
                    MessageBox.Show(DatabaseResources.YourLogsHaveBeenSentUsingSelectedOptionsText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                  End If

                  UpdateDateDisplay(True)
                  RaiseEvent ProcessFinished(Me, EventArgs.Empty)
                End If
              End If
            End Using

          Catch ex As Exception
            ___BRDebug.ReportError(ex.Message, ex, False)
          Finally
            _Cts = Nothing
            _SendToPlayoutInProgress = False
            StartProcessCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged(NameOf(IsBusy))
          End Try
      End Select

      ' All task, category and export progress items are cleared so the view drops its progress
      ' display. This runs after every branch, because each Catch reports the error and carries
      ' on; only an early Return skips it.
      p.CreateScheduleTask.Progress = Nothing
      p.RemoveAllItemsTask.Progress = Nothing
      p.RefreshLogTask.Progress = Nothing
      p.ScheduleSongsTask.Progress = Nothing
      For Each Category In p.SongCategories
        Category.Progress = Nothing
      Next
      p.ScheduleLinksTask.Progress = Nothing
      For Each Category In p.LinkCategories
        Category.Progress = Nothing
      Next
      p.ScheduleAdvertsTask.Progress = Nothing
      p.StationExportsTask.Progress = Nothing
      If p.StationExports IsNot Nothing Then
        For Each StationExport In p.StationExports
          StationExport.Progress = Nothing
        Next
      End If

      ' This clears only the local reference. Params itself is not changed.
      p = Nothing
      ___BRDebug.ExitMethod("Success")

    End Sub

#End Region

  End Class
End Namespace
