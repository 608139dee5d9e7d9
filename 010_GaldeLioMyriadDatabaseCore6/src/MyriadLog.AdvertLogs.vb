' Merges advert log files into the station's stored log one UTC hour at a time, and can undo that
' merge. MergeAdvertLogAsync can first call RemoveAdvertsAsync over the same rounded range. For
' each hour it then reads the break placeholders with ReadItems and loads the matching advert
' files, downloading them from FTP or Dropbox when configured. Inside one transaction per hour it
' swaps each empty break for its adverts through PrvReplaceItemWithItems, or writes a split
' break's summed length. RemoveAdvertsAsync walks the same hours the other way, collapsing each
' group of unplayed adverts back into one empty break and deleting the rest by reference. Merging
' sets the per-hour HourAdvertsMerged flag and removing clears it, and both methods call
' ItemEditedUpdateTimes after committing changes so item times follow the new lengths.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.Common6.StringMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadPublicData.Core
Imports Quartz

''' <summary>
''' Implements <see cref="ILog"></see> and the <see cref="INotifyPropertyChanged"></see> interface. Implements Log files for MyriadPlayout.
''' </summary>
''' <remarks></remarks>
Partial Public Class MyriadLog

#Region "Advert Logs"

    ''' <summary>
    ''' REads advert log files from a directory and merges them into the existing database logs.
    ''' </summary>
    ''' <param name="params">Required. Start and end date to merge</param>
    ''' <param name="reporting">Required. SHow messageboxes during operation</param>
    ''' <param name="progress">Required. Progress variable for reporting</param>
    Public Async Function MergeAdvertLogAsync(ByVal params As MergeAdvertLogsParams, ByVal reporting As ImportLogReportingEnum, ByVal progress As ProgressClass) As Task(Of MergeAdvertLogResult)

        ' A missing params object returns Nothing rather than a result, so callers must handle
        ' both Nothing and a result whose Success is False. The enter/exit pair keeps the debug
        ' trace balanced.
        If params Is Nothing Then
            DebugMode.EnterMethod("")
            DebugMode.ExitMethod("no params supplied")
            Return Nothing
        End If

        DebugMode.EnterMethod(String.Format("stationId:{0},startDateUtc {1}, endDateUtc {2}", StationId,
                                                                                               params.FirstHourUtc,
                                                                                               params.LastHourUtc))

        ' round params to hour
        Dim newparams = params
        ' Truncates the first hour to the start of its hour, e.g. 10:37:12 becomes 10:00:00, so
        ' the loop below steps on whole-hour boundaries.
        newparams.FirstHourUtc = newparams.FirstHourUtc.Date.AddHours(newparams.FirstHourUtc.Hour)
        ' Stretches the last hour to the end of its hour, e.g. 14:05 becomes 14:59:59, so a loop
        ' stepping from 10:00 visits 10:00 through 14:00 and includes the last hour itself.
        newparams.LastHourUtc = newparams.LastHourUtc.Date + New TimeSpan(newparams.LastHourUtc.Hour, 59, 59)

        ' Silent mode is on whenever the Messageboxes bit is clear in reporting. It is passed to
        ' every read, replace and error-report call below, so those calls also stay quiet.
        Dim noPopups As Boolean = (reporting And ImportLogReportingEnum.Messageboxes) = 0
        ' Counters build up hour by hour. Success is set only after the hour loop ends, so every
        ' early Return of this object reports a partial result with Success False.
        Dim result As New MergeAdvertLogResult

        ' Any exception not caught inside the loop lands in the outer Catch. It is reported with
        ' the connection-failure text, and Nothing is returned.
        Try

            ' One connection serves the whole run, and each hour's transaction is begun on it.
            Using db = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                ' if we have to replace existing breaks then remove them now
                If newparams.OverWriteExistingBreaks Then
                    ' The removal step gets its own progress row, which is then handed to
                    ' RemoveAdvertsAsync as progress?.Actions?.LastOrDefault.
                    If progress IsNot Nothing Then progress.AddAction(My.Resources.DatabaseResources.RemoveCurrentAdvertsText)
                    ' RemoveAdvertsAsync truncates LastHourUtc (hh:59:59) back to hh:00, which is
                    ' the same hour, so removal covers exactly the hours about to be merged and
                    ' clears their HourAdvertsMerged flags first.
                    Dim removeResult = Await RemoveAdvertsAsync(New RemoveAdvertsParams(newparams.FirstHourUtc, newparams.LastHourUtc, False, newparams.CurrentUser, params.Reason), progress?.Actions?.LastOrDefault, noPopups)

                    ' If removal fails, the merge stops before touching any hour and returns
                    ' Nothing, not the result object, after writing a failure entry to the history
                    ' log.
                    If removeResult.Success = False Then
                        ' cannot remove any previous breaks, or user cancelled, so exit
                        LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, newparams.FirstHourUtc, newparams.LastHourUtc, My.Resources.DatabaseResources.FailedToRemoveAnyPreviousAdvertsText, DirectoryEventStatusEnum.Failure)
                        DebugMode.ExitMethod("failed to remove")
                        Return Nothing
                    Else
                        ' Marks the removal row as done so the row added next starts the merge
                        ' phase.
                        If progress IsNot Nothing Then
                            progress.CurrentActionCaption = My.Resources.DatabaseResources.RemovedCurrentAdvertsText
                            progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                        End If
                    End If
                End If

                Dim currentItem As ProgressItem = Nothing
                ' The overall row is created only when the last hour's sequence base is greater
                ' than the first hour's. Otherwise currentItem stays Nothing and every later
                ' update to it is skipped.
                If progress IsNot Nothing AndAlso LogItemSequence.GetSequenceBaseFromUtcDateTime(newparams.LastHourUtc) > LogItemSequence.GetSequenceBaseFromUtcDateTime(newparams.FirstHourUtc) Then
                    currentItem = New ProgressItem(String.Format(My.Resources.DatabaseResources.MergingAdvertsLogId0Text, _StationId))
                    progress.AddAction(currentItem)
                End If

                ' A single progress row is reused for every hour. It is created lazily at the
                ' first hour found in the log, then its caption, status and progress are reset
                ' each hour.
                Dim noAdvertsProgressItem As ProgressItem = Nothing

                ' Cache of loaded advert files. previousFilename holds the first filename of the
                ' last loaded set, and previousAdvertFiles holds one ScheduledLogFile per filename
                ' by index. Hours whose first filename matches reuse the loaded files instead of
                ' reading or downloading them again.
                Dim previousFilename As String = ""
                Dim previousAdvertFiles As List(Of ScheduledLogFile) = Nothing

                ' anyItemsReplaced drives the HoursChangedEvent and the user notification at the
                ' end. anyBreaksProcessed drives the last-sent stamp and the success entry in the
                ' history log.
                Dim anyItemsReplaced As Boolean = False
                Dim anyBreaksProcessed As Boolean = False

                ' for every hour to merge ...
                Dim currentHour As DateTime = newparams.FirstHourUtc.ToUniversalTime
                ' The loop is inclusive. With a first hour of 10:00 and a last hour of 12:59:59 it
                ' visits 10:00, 11:00 and 12:00. ToUniversalTime above changes the start value
                ' only when its Kind is not Utc.
                While currentHour <= newparams.LastHourUtc

                    DebugMode.Append(String.Format("CurrentHour '{0}'", currentHour))

                    ' Percent of the range already covered at this hour's start. For 10:00 to
                    ' 12:59:59 the span is 3 hours less one second, so at 11:00 this is about
                    ' 33.3. Because the range starts at :00:00 and ends at :59:59, the span is
                    ' never zero while the loop runs.
                    Dim singleProgressFirstHourProportion As Double = (CLng(100) * ((currentHour.Ticks) - newparams.FirstHourUtc.Ticks) / (newparams.LastHourUtc.Ticks - newparams.FirstHourUtc.Ticks))
                    ' Percent of the range that one hour represents, about 33.3 in the same
                    ' example. It is used below to move SingleProgress within the hour as breaks
                    ' are handled.
                    Dim singleProgressOneHourProportion As Double = (CLng(100) * (TimeSpan.FromHours(1).Ticks) / (newparams.LastHourUtc.Ticks - newparams.FirstHourUtc.Ticks))
                    If newparams.SingleProgress IsNot Nothing Then
                        newparams.SingleProgress.Caption = String.Format(My.Resources.DatabaseResources.MergingAdvertBreaks0Text, currentHour.ToLocalTime.ToShortDateTimeString)
                        newparams.SingleProgress.Progress = singleProgressFirstHourProportion
                    End If


                    Dim changesMade As Boolean = False

                    ' Progress of the overall row by whole hours, with the divisor floored at 1.
                    ' For 10:00 to 12:59:59 the span is about 2.9997 hours, giving about 33.3 at
                    ' 11:00. For a single-hour range the span is about 0.9997 and is floored to 1,
                    ' so progress stays 0 until the end.
                    If currentItem IsNot Nothing Then currentItem.Progress = 100 * ((currentHour - newparams.FirstHourUtc).TotalHours / Max((newparams.LastHourUtc - newparams.FirstHourUtc).TotalHours, 1))
                    ' The hour-start sequence is kept for setting the hour flag and recalculating
                    ' times after the merge.
                    Dim currentHourSeq As LogItemSequence = GetSequenceWithHourStartIndex(currentHour)

                    ' An hour with no hour-start item is skipped entirely: nothing is read or
                    ' loaded, and it gets no HourAdvertsMerged flag. The failure mark lands on the
                    ' reused row, which still shows the previous hour's caption.
                    If ReadHourStartItem(currentHour, noPopups) Is Nothing Then
                        ' the hour start is not in the log????
                        If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Failure
                        DebugMode.Append(String.Format(My.Resources.DatabaseResources.HourNotFoundInLog0Text, currentHour))
                        If (reporting And ImportLogReportingEnum.Messageboxes) <> 0 Then
                            If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Failure
                            ' The question is asked only when messageboxes are enabled and the
                            ' whole range is this one hour. In multi-hour merges a missing hour is
                            ' skipped silently.
                            If currentHour.IsSameHour(newparams.FirstHourUtc) And currentHour.IsSameHour(newparams.LastHourUtc) Then
                                ' No is the default button. Only a No answer stops the merge; any
                                ' other answer falls through to the next hour.
                                If System.Windows.MessageBox.Show(String.Format(My.Resources.SchedulingResources.Hour0CouldNotBeFoundInLogDoYouWantToContinueMergingAdvertLogsQuestionText,
                                                   currentHour.ToLocalTime.ToString("g")),
                                                   GetApplicationTitle(),
                                                   System.Windows.MessageBoxButton.YesNo,
                                                   System.Windows.MessageBoxImage.Question,
                                                   System.Windows.MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then
                                    ' give the user to stop the merge
                                    If currentItem IsNot Nothing Then currentItem.Success = ProgressItem.SuccessEnum.Failure
                                    LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, newparams.FirstHourUtc, newparams.LastHourUtc, String.Format(My.Resources.DatabaseResources.UserCancelledWhen0UtcHourWasNotFoundInLogText, currentHour), DirectoryEventStatusEnum.Failure)
                                    DebugMode.ExitMethod("user cancelled import")
                                    ' Cancelling returns the partial result, with Success still
                                    ' False, rather than Nothing. Hours merged before this one
                                    ' stay committed.
                                    Return result
                                End If
                            End If
                        End If
                        currentHour = currentHour.AddHours(1)
                        Continue While

                    End If


                    ' This caption is saved so it can be restored after the file-loading captions
                    ' below overwrite it.
                    Dim readingCaption As String = String.Format(My.Resources.DatabaseResources.ReadingAdvertBreaksForValueText, currentHour.ToLocalTime.ToString("g"))
                    If progress IsNot Nothing Then
                        If noAdvertsProgressItem Is Nothing Then
                            noAdvertsProgressItem = New ProgressItem(readingCaption)
                            progress.AddAction(noAdvertsProgressItem)
                        Else
                            noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.InProgress
                            noAdvertsProgressItem.Caption = readingCaption
                            noAdvertsProgressItem.Progress = 0
                        End If
                    End If

                    ' Filter passed to ReadItems. Only break placeholders and split breaks are
                    ' candidates for filling; adverts already in the hour are not read here.
                    Dim itemQuery As String =
                        String.Format("(ItemType={0} OR ItemType={1}) ",
                        MyriadItemTypes.BreakLog.ToInvariantString,
                        MyriadItemTypes.SplitBreak.ToInvariantString)

                    ' Reads every matching item from the hour's first to last sequence index. The
                    ' position of each break is what PrvReplaceItemWithItems later replaces.
                    Dim breakItems = ReadItems(GetSequenceWithHourStartIndex(currentHour), GetSequenceWithLastIndex(currentHour), LogItemAdditionalInfoEnum.None, itemQuery, noPopups)

                    ' An hour without breaks still gets HourAdvertsMerged and skips file loading.
                    ' The cached files and previousFilename are left as they were for the next
                    ' hour.
                    If breakItems Is Nothing OrElse breakItems.Count = 0 Then

                        ' no breaks found in this hour
                        DebugMode.Append(String.Format("No breaks found in {0} (utc) hour ", currentHour))

                        ' set hour start flag to progress
                        SetHourEditFlags(currentHourSeq.SequenceBase, LogItemFlagsEnum.HourAdvertsMerged)

                        If noAdvertsProgressItem IsNot Nothing Then
                            noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.NoAdvertsBreaksIn0Text, currentHour.ToLocalTime.ToString("g"))
                            noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Success
                            noAdvertsProgressItem.Progress = 100
                        End If

                        ' we don;t return here, as there might be longer breaks that have been populated in another log file to the previous break

                        ' move on to next hour
                        currentHour = currentHour.AddHours(1)
                        Continue While

                    Else
                        DebugMode.Append($"Found {breakItems.Count} breaks in {currentHour} utc hour ")
                    End If

                    ' Filenames are worked out from the local hour. A Nothing list becomes empty,
                    ' so the load loop below runs zero times.
                    Dim advertFilenames As List(Of String) = StationSettings.AdvertLogs.GetFilenames(currentHour.ToLocalTime)
                    If advertFilenames Is Nothing Then advertFilenames = New List(Of String)

                    ' create holders for the advert files
                    If previousAdvertFiles Is Nothing Then
                        ' The holder list is sized only here, from the first hour that has breaks.
                        ' Later loads write previousAdvertFiles(i) by index, so each later hour's
                        ' filename count must not exceed this one.
                        previousAdvertFiles = New List(Of ScheduledLogFile)
                        For i = 0 To advertFilenames.Count - 1
                            previousAdvertFiles.Add(Nothing)
                        Next
                    End If

                    ' if the previous shared base is different to this one, then we need to load new adverts log files
                    '     => if the array is a different size as well
                    If advertFilenames.FirstOrDefault = previousFilename Then
                        ' Only the first filename is compared. When it matches the cached set,
                        ' loading is skipped and the breaks are filled from the files already in
                        ' memory.
                        GoTo MergeBreaks
                    End If


                    ' load new adverts log file

                    previousFilename = advertFilenames.FirstOrDefault
                    ' Each filename is loaded into the same index of previousAdvertFiles,
                    ' replacing whatever that slot held for earlier hours.
                    For i As Integer = 0 To advertFilenames.Count - 1

                        Dim currentFilename As String = advertFilenames(i)

                        ' load a new advert log file (which may be empty)
                        Select Case StationSettings.AdvertLogs.LocationType

                            ' For FTP the remote path is mirrored under the local Logs\Adverts\FTP
                            ' folder. LocalPath begins with "/", so after the slash replacement it
                            ' also supplies the separator after "FTP".
                            Case LogFilesLocation.LocationTypeEnum.FTP

                                Dim ftpUri As New Uri(currentFilename)
                                ' ftp://.../MyriadPlayout/secure_logs/0002/2015-06-26.xml

                                Dim downloadedFilepath As String = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Adverts", "FTP") & ftpUri.LocalPath.Replace("/", "\")
                                ' F://Logs/Adverts/FTP/MyriadPlayout/secure_logs/0002/2015-06-26.xml

                                Dim ftpDir As String = Path.GetDirectoryName(downloadedFilepath)
                                ' A folder that cannot be created is logged for this hour, and
                                ' Exit While then leaves the hour loop. Execution continues at the
                                ' final section, which still sets result.Success to True and
                                ' reports the counts gathered so far.
                                If Not Directory.Exists(ftpDir) Then
                                    Try
                                        Directory.CreateDirectory(ftpDir)
                                    Catch ex As Exception
                                        LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, currentHour, currentHour, String.Format(My.Resources.DatabaseResources.CouldNotCreateLogDirectoryValueErrorText, ftpDir, ex.Message), DirectoryEventStatusEnum.Failure)
                                        Exit While ' stop merging (error has been reported in the log)
                                    End Try
                                End If

                                ' The row caption shows which file is downloading, and the row
                                ' itself is passed to the helper as its progress item.
                                If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.DownloadingLogFileValueText, currentFilename)

                                ' attempt to download the advert log file
                                Dim downloadResult As BooleanResult
                                ' A new helper is built for each file from the station's FTP
                                ' settings and disposed once the download finishes.
                                Using ftpHelper As New FtpHelper(StationSettings.AdvertLogs.FtpHost, StationSettings.AdvertLogs.FtpPassiveMode, StationSettings.AdvertLogs.FtpUsername, StationSettings.AdvertLogs.FtpPassword)
                                    downloadResult = Await ftpHelper.DownloadFtpFileAsync(ftpUri.LocalPath, downloadedFilepath, noAdvertsProgressItem)
                                End Using
                                ' After a failed download currentFilename still holds the remote
                                ' URI text and is handed to LoadFileAsync below. Whether that load
                                ' succeeds decides whether the slot ends up Nothing.
                                If downloadResult.Result = False Then
                                    ' we cannot download the advert log file
                                    LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, currentHour, currentHour, String.Format(My.Resources.GeneralResources.ErrorDownloadingLogFileValueErrorText, currentFilename, downloadResult.FailMessage), DirectoryEventStatusEnum.Failure)
                                Else
                                    ' we have downloaded it
                                    currentFilename = downloadedFilepath
                                End If

                            ' For Dropbox the filename is treated as a relative path and mirrored
                            ' under the local Logs\Adverts\Dropbox folder in the same way as FTP.
                            Case LogFilesLocation.LocationTypeEnum.Dropbox

                                Dim dropboxUri As New Uri(currentFilename, UriKind.Relative)
                                Dim downloadedFilepath As String = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Adverts", "Dropbox") & dropboxUri.OriginalString.Replace("/", "\")

                                Dim dropboxDir As String = Path.GetDirectoryName(downloadedFilepath)
                                ' A folder that cannot be created ends the hour loop the same way
                                ' as in the FTP branch.
                                If Not Directory.Exists(dropboxDir) Then
                                    Try
                                        Directory.CreateDirectory(dropboxDir)
                                    Catch ex As Exception
                                        LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, currentHour, currentHour, String.Format(My.Resources.DatabaseResources.CouldNotCreateLogDirectoryValueErrorText, dropboxDir, ex.Message), DirectoryEventStatusEnum.Failure)
                                        Exit While ' stop merging (error has been reported in the log)
                                    End Try
                                End If

                                If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.DownloadingLogFileValueText, currentFilename)
                                Dim downloadResult As BooleanResult
                                Using dropboxHelper As New LogFilesDropboxHelper(StationSettings.AdvertLogs)
                                    ' attempt to download the advert log file
                                    downloadResult = Await dropboxHelper.DownloadFileAsync(dropboxUri.OriginalString, downloadedFilepath, noAdvertsProgressItem)
                                End Using
                                ' A failed download is logged, and the load below is then tried on
                                ' the original Dropbox path text.
                                If downloadResult.Result = False Then
                                    LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, currentHour, currentHour, String.Format(My.Resources.GeneralResources.ErrorDownloadingLogFileValueErrorText, currentFilename, downloadResult.FailMessage), DirectoryEventStatusEnum.Failure)
                                Else
                                    ' we have downloaded it
                                    currentFilename = downloadedFilepath
                                End If

                        End Select

                        ' now read in the advert log file
                        If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.LoadingLogFile0Text, Path.GetFileName(currentFilename))

                        ' A new ScheduledLogFile replaces the slot before loading, so files from
                        ' an earlier set do not survive into this one.
                        previousAdvertFiles(i) = New ScheduledLogFile(_MyriadDatabase, _StationId, StationSettings.AdvertLogs.MediaFieldIsExternalReference, progress)
                        ' The local hour is passed as the log's date context. A successful load
                        ' keeps all of the file's items, and the merge filters them by break time
                        ' later.
                        If Await previousAdvertFiles(i).LoadFileAsync(currentFilename, currentHour.ToLocalTime, noPopups, ScheduledLogFile.LoadPeriodEnum.All, -1.0F) Then
                            DebugMode.Append($"Read advert log file '{currentFilename}' for {currentHour} (utc) hour - {previousAdvertFiles(i).LogItems.Count} items.")

                            ' convert to utc times
                            ' we do it simply in this case (as time will be same for each log file, do hour date section in one hit using hour local time)
                            For Each item In previousAdvertFiles(i).LogItems.Where(Function(logItem) logItem.ReferenceDateTimeUtc.Date <= Date.MinValue).ToList
                                item.ReferenceDateTimeUtc = (currentHour.ToLocalTime.Date + item.ReferenceDateTimeUtc.TimeOfDay).ToUniversalTime ' so that we can always ajdust the reference time from the previous day to the original day when saving
                            Next

                        Else
                            DebugMode.Append($"Failed to read advert log file '{currentFilename}' for {currentHour} (utc) hour ")
                            ' A file that fails to load leaves a Nothing slot. Every use below
                            ' filters out Nothing, so the other files can still fill breaks.
                            previousAdvertFiles(i) = Nothing
                        End If
                    Next


' Reached either after loading new files or directly from the cache check when the files are
' unchanged.
MergeBreaks:
                    If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = readingCaption

                    ' merge this break log into the existing adverts

                    If previousAdvertFiles IsNot Nothing AndAlso previousAdvertFiles.Any(Function(f) f IsNot Nothing AndAlso f.LogItems.Count > 0) Then
                        Try
                            ' One transaction covers all replacements in this hour, so a failed
                            ' replacement rolls back the whole hour. Earlier hours are already
                            ' committed and stay merged.
                            Using transaction = db.BeginTransaction(IsolationLevel.ReadUncommitted)
                                If noAdvertsProgressItem IsNot Nothing Then
                                    noAdvertsProgressItem.Caption = readingCaption ' reset caption
                                    noAdvertsProgressItem.Progress = 10
                                End If

                                If noAdvertsProgressItem IsNot Nothing Then
                                    noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.MergingAdvertsFor0Text, currentHour.ToLocalTime.ToString("g"))
                                    noAdvertsProgressItem.Progress = 10
                                End If


                                ' Progress uses count/(Count+1), so it never reaches 100 inside
                                ' the loop. With 3 breaks the proportions are 0.25, 0.5 and 0.75,
                                ' giving row progress of 32.5, 55 and 77.5. SingleProgress moves
                                ' the same way within this hour's share.
                                For countLogItems As Integer = 1 To breakItems.Count
                                    Dim progressProportion As Double = countLogItems / (breakItems.Count + 1)
                                    If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Progress = 10 + (90 * progressProportion)
                                    If newparams.SingleProgress IsNot Nothing Then newparams.SingleProgress.Progress = singleProgressFirstHourProportion + (singleProgressOneHourProportion * (0.1 + (0.9 * progressProportion)))

                                    Dim item = breakItems(countLogItems - 1)
                                    Select Case item.ItemType
                                        Case MyriadItemTypes.BreakLog

                                            DebugMode.Append(String.Format("Found Advert Break {0} (utc) - Status: {1}", item.ReferenceDateTimeUtc,
                                                                                                    item.ItemStatus))
                                            ' Only breaks with Bad status are treated as unfilled
                                            ' placeholders, and only these are counted in
                                            ' TotalBreaksFound.
                                            If item.ItemStatus <> LogItemStatusEnum.Bad Then
                                                ' if advert import has been trapped, then break has been added to advert log file and is already populated
                                                '    so, we don't want to replace it with the same one
                                                Continue For
                                            End If

                                            result.TotalBreaksFound += 1

                                            If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.MergingAdvertsFor0Text, item.ReferenceDateTimeUtc.ToLocalTime.ToString("g"))
                                            ' this is a break entry - so need to replace it with the advert data
                                            Dim replacementItems As New LogItems
                                            ' Adverts are gathered from every loaded file whose
                                            ' reference time exactly equals the break's, in file
                                            ' order and then in each file's own order.
                                            For Each advertsLogFile In previousAdvertFiles.Where(Function(f) f IsNot Nothing)
                                                replacementItems.AddRange((From a In advertsLogFile.LogItems Where a.ReferenceDateTimeUtc = item.ReferenceDateTimeUtc
                                                                           Select a).ToList)
                                            Next

                                            DebugMode.Append($"Found {replacementItems.Count} adverts to insert into break")

                                            ' When no advert matches, the empty break stays in
                                            ' place. The break still counts as processed, but not
                                            ' as filled.
                                            If replacementItems.Count > 0 Then
                                                ' if we have adverts to fill this break, then remove the existing filler items
                                                replacementItems.ToList.ForEach(Sub(a)
                                                                                    ' allocate a new Guid so any traps can identify new ones
                                                                                    a.LogItemId = Guid.NewGuid
                                                                                    ' reset flags
                                                                                    a.ItemFlags = 0
                                                                                End Sub)
                                                ' The last advert takes the break's ChainType, so
                                                ' whatever follows the break chains from the filled
                                                ' block as it did from the break. RemoveAdvertsAsync
                                                ' copies this back when it rebuilds the break.
                                                replacementItems.Last.ChainType = item.ChainType

                                                ' The break's sequence is replaced by the adverts
                                                ' inside this hour's transaction. Passing the
                                                ' transaction means the replacement is undone with
                                                ' the rollback below if it fails.
                                                If Not PrvReplaceItemWithItems(item.ItemSequence, replacementItems, db, transaction, True, noPopups) Then
                                                    DebugMode.Append($"Failed to replace empty advert break with populated adverts for {item.ReferenceDateTimeUtc} (utc) ")
                                                    transaction.Rollback()
                                                    If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Failure
                                                    LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, newparams.FirstHourUtc, newparams.LastHourUtc, String.Format(My.Resources.DatabaseResources.FailedToMergedAdvertsFor0UtcText, currentHour), DirectoryEventStatusEnum.Failure)
                                                    DebugMode.ExitMethod("failed to merge adverts")
                                                    ' Returns the partial result with Success False.
                                                    ' Counts from earlier hours remain in it.
                                                    Return result
                                                Else
                                                    ' TotalAdvertsMerged counts adverts, and
                                                    ' TotalBreaksFilled counts breaks, so three adverts
                                                    ' into one break add 3 and 1.
                                                    result.TotalAdvertsMerged += replacementItems.Count
                                                    result.TotalBreaksFilled += 1
                                                    anyItemsReplaced = True
                                                    changesMade = True
                                                End If
                                            End If
                                            anyBreaksProcessed = True

                                        Case MyriadItemTypes.SplitBreak

                                            ' Split breaks are sized only when the station allows
                                            ' importing their length, and only while they are
                                            ' unplayed and not playing.
                                            If StationSettings.Scheduling.ImportSplitBreakDurationFromLogFiles AndAlso item.HasPlayed = False AndAlso item.PlayingState = 0 Then


                                                result.TotalBreaksFound += 1

                                                If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.MergingAdvertsFor0Text, item.ReferenceDateTimeUtc.ToLocalTime.ToString("g"))
                                                ' this is a break entry - so we need to calculate its length, by adding the lengths of the matching adverts together
                                                Dim matchingItems As New LogItems
                                                For Each advertsLogFile In previousAdvertFiles.Where(Function(f) f IsNot Nothing)
                                                    matchingItems.AddRange((From a In advertsLogFile.LogItems Where a.ReferenceDateTimeUtc = item.ReferenceDateTimeUtc
                                                                            Select a).ToList)
                                                Next

                                                ' The break length is the sum of the matching
                                                ' adverts' lengths, with negative lengths counted as
                                                ' zero. For example, 30 s, 20 s and -5 s give 50 s.
                                                ' With no matches the length is zero.
                                                Dim breakLength As TimeSpan = TimeSpan.FromSeconds(matchingItems.Select(Function(a) Max(a.ReferenceLength.TotalSeconds, 0)).Sum)
                                                Dim newSplitBreak As New SplitBreak(item.ReferenceDateTimeUtc, breakLength)

                                                ' we need to make sure we save the utc times

                                                If WriteSplitBreakLength(newSplitBreak, noPopups) Then
                                                    result.TotalAdvertsMerged += matchingItems.Count
                                                    result.TotalBreaksFilled += 1
                                                    anyItemsReplaced = True
                                                    changesMade = True
                                                End If
                                                anyBreaksProcessed = True
                                            End If

                                    End Select

                                Next

                                ' The row is marked as a success before the commit. An exception
                                ' from Commit is handled by the Catch below, which marks the row
                                ' as failed.
                                If noAdvertsProgressItem IsNot Nothing Then
                                    noAdvertsProgressItem.Caption = String.Format(My.Resources.DatabaseResources.MergedAdvertsFor0Text, currentHour.ToLocalTime.ToString("g")) ' reset caption
                                    noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Success
                                    noAdvertsProgressItem.Progress = 100
                                End If

                                transaction.Commit()

                                ' Restores the connection's isolation level, because SQL Server
                                ' keeps a transaction's isolation level on the connection after
                                ' that transaction ends.
                                DatabaseMethods.ResetIsolationLevel(db)
                            End Using

                            ' Times are recalculated only after the commit and only if something
                            ' changed, since replacing a break with adverts changes the hour's
                            ' running length.
                            If changesMade Then ItemEditedUpdateTimes(currentHourSeq, MyriadItemTypes.Unknown, newparams.ForceUpdateTimes, False, noPopups) ' see if we need to update all the times because an item has doubled in length because of replacedItems

                            ' The hour is flagged as merged after a successful commit, whether or
                            ' not any break was actually filled.
                            SetHourEditFlags(currentHourSeq.SequenceBase, LogItemFlagsEnum.HourAdvertsMerged)

                        Catch ex As Exception
                            ' An exception here is reported for this hour, and the partial
                            ' result is returned with Success still False. The hour is left
                            ' without a merged flag.
                            ReportError(String.Format(My.Resources.DatabaseResources.StartingNewTransactionToMergeAdvertsFor0Text, currentHour.ToLocalTime.ToString("g")), ex, noPopups, False)
                            If noAdvertsProgressItem IsNot Nothing Then noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Failure
                            DebugMode.ExitMethod("failed to merge adverts")
                            Return result
                        End Try
                    ElseIf params.Reason = ScheduleReasonEnum.EmergencySchedule Then
                        ' if we are not merging results (because the advert logs could not be found), then we still need to set the edit flag
                        '     => as we would otherwise never set this flag without the adverts present.
                        SetHourEditFlags(currentHourSeq.SequenceBase, LogItemFlagsEnum.HourAdvertsMerged)

                    End If

                    ' Normal advance. The skip branches above advance the hour themselves before
                    ' Continue While.
                    currentHour = currentHour.AddHours(1)

                End While

                ' The change event covers the whole rounded range, not just the hours that
                ' changed.
                If anyItemsReplaced Then
                    RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(newparams.FirstHourUtc, newparams.LastHourUtc, ILog.HoursChangeTypeEnum.AdvertsMerged))
                End If

                ' close the database and exit method
                result.Success = True

                If noAdvertsProgressItem IsNot Nothing Then
                    noAdvertsProgressItem.Caption = result.GetResultsString
                    noAdvertsProgressItem.Success = ProgressItem.SuccessEnum.Success
                    noAdvertsProgressItem.Progress = 100
                End If

                If anyBreaksProcessed Then

                    ' The last-sent stamp uses local Now and the Windows user name, and is written
                    ' only when at least one break was processed.
                    StationSettings.AdvertLogs.SetLogsLastSent(Now, System.Environment.UserName)
                    LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, newparams.FirstHourUtc, newparams.LastHourUtc, "", params.LogEventsAsSystemEvent(), DirectoryEventStatusEnum.Success)

                End If

                If anyItemsReplaced Then
                    ' notify users
                    Dim notificationType As Notifications.NotificationTypeEnum
                    ' The notification type follows the merge reason: emergency, user-initiated
                    ' (schedule change or programme manager action), or automatic for every other
                    ' reason.
                    Select Case params.Reason
                        Case ScheduleReasonEnum.EmergencySchedule
                            notificationType = Notifications.NotificationTypeEnum.ScheduleEmergencyScheduledAdverts
                        Case ScheduleReasonEnum.ScheduleChange, ScheduleReasonEnum.ProgrammeManagerAction
                            notificationType = Notifications.NotificationTypeEnum.ScheduleUserScheduledAdverts
                        Case Else
                            notificationType = Notifications.NotificationTypeEnum.ScheduleAutoScheduledAdverts
                    End Select
                    ' CObj gives both branches of If the type Object so CStr can convert either
                    ' the station name or the numeric StationId. A missing current user is shown
                    ' with the unknown-user text.
                    Dim parametersNotification As GaldeLio.MyriadDatabaseCore6.Notifications.NotificationParams = Notifications.Manager.GetNotificationParams(
                                            notificationType,
                                            CStr(If(StationInfo IsNot Nothing, StationInfo.StationName, CObj(StationId))),
                                            If(newparams.CurrentUser Is Nothing, My.Resources.GeneralResources.UnknownParenthesesText, newparams.CurrentUser.Name),
                                            newparams.FirstHourUtc.ToLocalTime.ToString,
                                            newparams.LastHourUtc.ToLocalTime.ToString)
                    ' The notification is keyed by the station's family-settings id when
                    ' StationInfo exists, and by StationId otherwise.
                    MyriadDatabase.NotificationManager.TriggerNotificationAsync(notificationType, CStr(If(StationInfo IsNot Nothing, StationInfo.FamilySettingsStationId, CObj(StationId))), parametersNotification)
                End If

                ' The overall row is closed only on this success path. Early returns leave it as
                ' they found it or marked as failed.
                If currentItem IsNot Nothing Then
                    currentItem.Caption = My.Resources.DatabaseResources.MergeAdvertsFinishedText
                    currentItem.Success = ProgressItem.SuccessEnum.Success
                    currentItem.Progress = 100
                End If

                DebugMode.ExitMethod("success")
                Return result

            End Using

        Catch ex As Exception
            ' Marks whatever progress action is current as failed. That may be the removal row or
            ' a later one, depending on where the exception occurred.
            If progress IsNot Nothing Then progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failure
            LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdvertsMerged, newparams.FirstHourUtc, newparams.LastHourUtc, String.Format(My.Resources.DatabaseResources.CouldNotGetConnectionToDatabaseColon0Text, ex.Message), DirectoryEventStatusEnum.Failure)
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToStartMergingAdverts0Text, ex, noPopups, False)
            DebugMode.ExitMethod("failed to open connection")
            Return Nothing
        End Try

    End Function

#End Region

#Region "remove advert logs"

    ''' <summary>
    ''' The reverse of a merge: in each hour of the range, the adverts that fill a break (those sharing
    ''' a break time and not yet played) are put back into one empty break, and the hour loses its
    ''' merged flag. With ForceBreakRemoval, the empty breaks go too.
    ''' </summary>
    Public Async Function RemoveAdvertsAsync(params As RemoveAdvertsParams, progress As ProgressItem, silentMode As Boolean) As Task(Of RemoveAdvertsResult)
        ' Starts with Success False. A Nothing params returns this object, not Nothing, unlike the
        ' merge.
        Dim result As New RemoveAdvertsResult(False)
        If params Is Nothing Then Return result
        ' Both ends are truncated to the start of their hour, e.g. 10:20 becomes 10:00 and
        ' 14:59:59 becomes 14:00, so the loop visits each hour once.
        Dim firstHourUtc = params.FirstHourUtc.Date.AddHours(params.FirstHourUtc.Hour)
        Dim lastHourUtc = params.LastHourUtc.Date.AddHours(params.LastHourUtc.Hour)
        ' Inclusive hour count, at least 1. For 10:00 to 14:00 it is 5, so progress shows 0, 20,
        ' 40, 60 and 80 at each hour start, then 100 after the loop.
        Dim totalHours = Math.Max((lastHourUtc - firstHourUtc).TotalHours, 0) + 1
        Try
            Using db = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim currentHour = firstHourUtc
                While currentHour <= lastHourUtc
                    If progress IsNot Nothing Then progress.Progress = 100 * (currentHour - firstHourUtc).TotalHours / totalHours
                    ' Reads both adverts and break placeholders. The adverts are regrouped into
                    ' breaks below, and the placeholders are needed only for ForceBreakRemoval.
                    Dim itemQuery = String.Format("(ItemType={0} OR ItemType={1}) ", MyriadItemTypes.Advert.ToInvariantString, MyriadItemTypes.BreakLog.ToInvariantString)
                    Dim hourItems = ReadItems(GetSequenceWithHourStartIndex(currentHour), GetSequenceWithLastIndex(currentHour), LogItemAdditionalInfoEnum.None, itemQuery, silentMode)
                    If hourItems IsNot Nothing AndAlso hourItems.Count > 0 Then
                        Using transaction = db.BeginTransaction(IsolationLevel.ReadUncommitted)
                            Dim deleteReferences As New List(Of Integer)
                            ' Unplayed adverts are grouped by their shared break time, so each
                            ' group is one break filled by a merge. Played adverts are left in
                            ' place.
                            For Each breakAdverts In hourItems.Where(Function(item) item.ItemType = MyriadItemTypes.Advert AndAlso Not item.HasPlayed).GroupBy(Function(item) item.ReferenceDateTimeUtc)
                                Dim adverts = breakAdverts.ToList
                                ' The rebuilt break has Bad status, which is the status the merge
                                ' treats as fillable. It takes the last advert's ChainType,
                                ' reversing the copy made during the merge.
                                Dim emptyBreak As New LogItem With {.ItemType = MyriadItemTypes.BreakLog, .ItemStatus = LogItemStatusEnum.Bad, .ReferenceDateTimeUtc = breakAdverts.Key, .ChainType = adverts.Last.ChainType}
                                ' The first advert's position is replaced by the single empty
                                ' break. The others in the group are queued for deletion by
                                ' reference. For example, three adverts at 10:15 become one break:
                                ' AdvertBreaksReset rises by 1 and AdvertsRemovedFromBreaks by 3.
                                If Not PrvReplaceItemWithItems(adverts.First.ItemSequence, New LogItems From {emptyBreak}, db, transaction, True, silentMode) Then
                                    transaction.Rollback()
                                    ' A failed replacement rolls back only this hour and returns
                                    ' with Success False. Hours already handled stay committed.
                                    Return result
                                End If
                                deleteReferences.AddRange(adverts.Skip(1).Select(Function(item) item.ItemSequence.Reference))
                                result.AdvertBreaksReset += 1
                                result.AdvertsRemovedFromBreaks += adverts.Count
                            Next
                            If params.ForceBreakRemoval Then
                                ' Only breaks that were already empty when the hour was read are
                                ' queued. Breaks rebuilt above are not in hourItems, so they
                                ' survive.
                                deleteReferences.AddRange(hourItems.Where(Function(item) item.ItemType = MyriadItemTypes.BreakLog AndAlso item.ItemStatus = LogItemStatusEnum.Bad).Select(Function(item) item.ItemSequence.Reference))
                            End If
                            For Each reference In deleteReferences
                                ' Each queued row is deleted by its Reference inside the hour's
                                ' transaction, with the value passed as a parameter.
                                Using command As New SqlClient.SqlCommand($"DELETE FROM [{_TableName}] WHERE [Reference]=@Reference", db, transaction)
                                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = reference
                                    command.ExecuteNonQuery()
                                End Using
                            Next
                            ' The merged flag is cleared inside the same transaction, so it
                            ' commits together with the deletions.
                            Await ClearHourEditFlagsAsync(GetSequenceWithHourStartIndex(currentHour).SequenceBase, LogItemFlagsEnum.HourAdvertsMerged, db, transaction, silentMode)
                            transaction.Commit()
                            DatabaseMethods.ResetIsolationLevel(db)
                        End Using
                        ' Times are forced to recalculate after the commit, because collapsing
                        ' adverts into breaks shortens the hour.
                        ItemEditedUpdateTimes(GetSequenceWithHourStartIndex(currentHour), MyriadItemTypes.Unknown, True, False, silentMode)
                    End If
                    currentHour = currentHour.AddHours(1)
                End While
            End Using
            ' Reached only if every hour finished without a failed replacement or an exception.
            result.Success = True
            If progress IsNot Nothing Then progress.Progress = 100
        Catch ex As Exception
            ' Errors are reported under the rounded range. The result returned still holds the
            ' counts from hours completed before the failure, with Success False.
            ReportError(String.Format("removing the adverts from {0} to {1} (utc)", firstHourUtc, lastHourUtc), ex, silentMode, False)
        End Try
        Return result
    End Function

#End Region

End Class
