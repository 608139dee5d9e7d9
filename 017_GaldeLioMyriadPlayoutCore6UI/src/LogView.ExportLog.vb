' Adds export and playout-mode helpers to the log view. ExportLog gathers the items for the hour
' of the highlighted row, then hands them to a station exporter and reports the outcome through an
' optional progress class and message boxes. The steps run in a fixed order: choose the source,
' read the items, mark the progress as exporting, write, then report. The other members change the
' playout mode, mix items down into multitrack audio, build an item filter, or save items to a
' scheduled log file.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GongSolutions.Wpf.DragDrop

Partial Public Class LogView
  Inherits System.Windows.Controls.UserControl
  Implements INotifyPropertyChanged, IDragSource, IDropTarget, IRowReorderBehaviorDropHandler, IViewTileSmartInfoSource, IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon, IViewTilePlayout, IViewTileEngine, IViewTileQae, IViewTileHardware, IViewTileDirectory, IViewTileReplication, IViewTileScheduledLog, IViewTileNotification, IViewTilePreferences, IJogable


  ''' <summary>
  ''' The qae argument must be a QaeBase, since CType throws on any other type; the mode is set to
  ''' Towards for the given sequence.
  ''' </summary>
  Private Async Function JumpToLiveRemoteMode(qae As IQae, sequenceToStartPlayoutFrom As LogItemSequence) As Task(Of Boolean)
    Return Await CType(qae, QaeBase).ChangeModeAsync(sequenceToStartPlayoutFrom, DbCoreShared.QaeModeEnum.Towards, IQae.ChangeModeReasonEnum.JumpToLiveNotRunning, True, False, False)
  End Function


  ''' <summary>
  ''' newMode must have a value because .Value is read. The view moves to the current time only
  ''' after ChangeModeAsync reports success, and that same flag is returned.
  ''' </summary>
  Private Async Function ShowOldChangeModeMessageIsNewSequence(sequenceToStartPlayoutFrom As LogItemSequence, newMode As DbCoreShared.QaeModeEnum?) As Task(Of Boolean)
    Dim isOk As Boolean = Await CType(_Qae, QaeBase).ChangeModeAsync(sequenceToStartPlayoutFrom, newMode.Value, IQae.ChangeModeReasonEnum.OldChangeModeMessage, True, False, False)
    If isOk Then
      Await JumpToNowAsync()
    End If
    Return isOk
  End Function


  Private Shared Async Function ExportLog(logView As LogView, exportLoggedEventsOnly As Boolean, sharedLog As MyriadLog, readProgressItem As ProgressItem, exportProgressClass As ProgressClass, logExport As StationExportBase, cancelToken As CancellationToken) As Task

    Dim sss As IEnumerable(Of LogItem) = Nothing
    Using waitCursor As New WaitCursor  'this may take a long time to execute...

      Dim sequenceBaseDateTimeUtc As Date
      Dim sequenceWithHourStartIndex, sequenceWithLastIndex As LogItemSequence

      ' The highlighted row fixes the hour to export. The start and last sequences both come from
      ' that row's base date-time.
      If Not exportLoggedEventsOnly Then
        sequenceBaseDateTimeUtc = CType(logView._VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.SequenceBaseDateTimeUtc
        sequenceWithHourStartIndex = MyriadLog.GetSequenceWithHourStartIndex(sequenceBaseDateTimeUtc)
        sequenceWithLastIndex = MyriadLog.GetSequenceWithLastIndex(sequenceBaseDateTimeUtc)

        ' This fast path runs only when the exporter needs no extra item detail. It filters the
        ' in-memory current items to the hour's sequence base and sorts them by index, then by
        ' item number.
        If Not logExport.RequiresAdditionalInfo().HasValue Then

          sss =
          logView.GetCurrentSequenceItemsViaLock()?.Where(Function(i As LogItem) i.SequenceBase = sequenceWithHourStartIndex.SequenceBase).OrderBy(Function(i As LogItem) i.SequenceIndex).ThenBy(Function(i As LogItem) i.ItemNumber).ToList()  ' OK, happens quick in this particular case
        End If
      End If

      ' This fallback runs when nothing was gathered above: the export is limited to logged
      ' events, the exporter needs extra detail, or the lock call returned Nothing, which the ?.
      ' passes through.
      If sss Is Nothing Then
        If logExport.RequiresAdditionalInfo().HasValue Then

          Dim readItemsResult As ObjectResult(Of ILog.ReadItemsResult) = Await sharedLog.ReadItemsAsync(sequenceWithHourStartIndex,
                                             sequenceWithLastIndex, logExport.RequiresAdditionalInfo().Value, Nothing)

          ' A Nothing result ends the export with no message. A failure message is shown after the
          ' wait cursor stops overriding, so the dialog is not covered by it.
          If readItemsResult Is Nothing Then
            Return
          ElseIf readItemsResult?.FailOrExceptionMessage() > "" Then
            waitCursor.DisableCursorOverride = True
            MessageBox.Show(readItemsResult.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
          Else
            sss = readItemsResult.Result?.LogItems.ToList
          End If

        Else
          sss = (Await logView._Log.ReadDisplayItemsForHoursAsync(sequenceWithHourStartIndex.SequenceBase, sequenceWithLastIndex.SequenceBase, False, ReadDisplayItemsInfoEnum.None, cancelToken, False))?.ToList()
        End If
      End If

      ' The progress class is optional, so every update to it is guarded.
      If exportProgressClass IsNot Nothing Then
        exportProgressClass.CurrentActionSuccess = ProgressItem.SuccessEnum.InProgress
        exportProgressClass.CurrentActionProgress = 100
        exportProgressClass.AddAction(PlayoutStringResources.ExportingText)
      End If

      Dim logsWriteResult As IntegerResult = Await logExport.WriteLogItemsAsync(sss.ToList())

      ' The wait cursor override is turned off before any of the three result dialogs below.
      waitCursor.DisableCursorOverride = True
      ' The write result is read three ways: failure or Nothing, zero items written (reported as
      ' success with a notice), or a positive count.
      If logsWriteResult Is Nothing OrElse logsWriteResult?.FailOrExceptionMessage() > "" Then
        If exportProgressClass IsNot Nothing Then
          exportProgressClass.CurrentActionSuccess = ProgressItem.SuccessEnum.Failed
        End If
        HelperWpf.TopMostMessageBox.Show(logsWriteResult?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      ElseIf logsWriteResult.Result = 0 Then
        If exportProgressClass IsNot Nothing Then
          exportProgressClass.CurrentActionSuccess = ProgressItem.SuccessEnum.Succeeded
          exportProgressClass.CurrentActionProgress = 100
        End If
        HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.ProcessCompletedWithoutAnyErrorsReportedHoweverNoLogfilesWereWrittenText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)

      Else
        If exportProgressClass IsNot Nothing Then
          exportProgressClass.CurrentActionSuccess = ProgressItem.SuccessEnum.Succeeded
          exportProgressClass.CurrentActionProgress = 100
          ' The docked progress bar is released only after a write with a nonzero count. On
          ' failure or zero writes it stays docked.
          logView.AppCallback.ReleaseDockedProgressBar(logView, exportProgressClass)
          exportProgressClass = Nothing
        End If
        HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YourLogHasBeenExportedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
      End If

    End Using
  End Function


  ''' <summary>
  ''' Returns False when any step throws, after reporting the error. This includes an empty items
  ''' list, because First throws there and the Catch handles it.
  ''' </summary>
  Private Shared Function MakeMulittrackAudioFiles(logView As LogView, dirName As String, mixdownAudioFormat As AudioFormat, items As LogItems, progressClass As ProgressClass) As Boolean
    Dim isMade As Boolean

    Try
      ' The shared playout log for the view's station is passed to the session together with the
      ' mixdown settings.
      Dim logFile As MyriadLog = logView.MyriadDatabase.GetSharedPlayoutLog(logView.StationId, False)
      Dim multiTrackExport As New MultiTrackExport("", dirName)
      Dim logMixdown As New LogMixdown With {.AudioFormat = mixdownAudioFormat, .Exporter = multiTrackExport}
      multiTrackExport.CreateSession(items, logFile, items.First.SequenceBaseDateTimeUtc, progressClass, logMixdown, Nothing)
      isMade = True
    Catch ex As Exception
      ___BRDebug.ReportError(PlayoutStringResources.MixingItemsText, ex, False)
      isMade = False
    End Try

    Return isMade
  End Function


  ''' <summary>
  ''' The returned predicate captures logItem and matches only the item at index 0 that shares its
  ''' sequence base.
  ''' </summary>
  Private Shared Function IsFirstItemOfSequence(logItem As LogItem) As Func(Of LogItem, Boolean)
    Return Function(i As LogItem) i.SequenceBase = logItem.SequenceBase AndAlso i.SequenceIndex = 0
  End Function


  ''' <summary>
  ''' items must not be empty, since the save date comes from the first item's base date-time and
  ''' nothing here catches the exception.
  ''' </summary>
  Private Shared Function SaveItemsToLogFile(logFile As ScheduledLogFile, fileName As String, items As LogItems, overwrite As Boolean, fileType As ScheduledLogFile.SaveLogFileTypeEnum) As Boolean
    Return logFile.SaveLogItemsToFile(fileName, items.First.SequenceBaseDateTimeUtc, overwrite, fileType, False)
  End Function

End Class
