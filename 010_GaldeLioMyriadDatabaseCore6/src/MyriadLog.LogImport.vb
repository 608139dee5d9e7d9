' Imports a scheduled log into this station's log, one hour at a time. ImportLogSectionAsync reads
' a single local file, splits its items at each HourStart into consecutive hours, refuses or
' overwrites hours already in the log, and deletes the hours it added if any write fails.
' ImportLogAsync walks a date range hour by hour and finds each hour's file through a
' LogFilesLocation. It fetches that file with DownloadLogFileAsync and caches it so later hours
' can reuse it. Both paths resolve title and artist ids and then call AddHourInternal for each
' hour, logging outcomes to the history.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports Quartz.Util
Partial Public Class MyriadLog
   Implements ILog,
              INotifyPropertyChanged

   ''' <summary>
   ''' Returns True only when every hour in the file was added; validation failures return False,
   ''' and the Return Nothing exits yield False through the Task(Of Boolean). In silent mode,
   ''' problems go only to the history log, with no message box.
   ''' </summary>
   Public Async Function ImportLogSectionAsync(params As ImportLogSectionParams) As Task(Of Boolean)
      If params Is Nothing Then
         EnterMethod2(DebugMode.Method, "No params supplied")
         ExitMethod2(DebugMode.Method, "No params supplied")
         Return False
      End If

      With params
         EnterMethod2(DebugMode.Method, String.Format("stationid: {0}, Filename:{1}, baseDate:{2},silentMode:{3},overwriteExisting:{4},clearPlays:{5},specificItems:{6}",
             StationId, .FileName, .ImportDateUtc, .SilentMode, .OverwriteExisting, .ClearPlays, .SpecificItems))
         ' VB compares a Nothing string as equal to "", so a missing filename is caught here too.
         If .FileName = "" Then
            LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, .ImportDateUtc, .ImportDateUtc, My.Resources.DatabaseResources.NoLogFileSpecifiedText)
            If .SilentMode = False Then MessageBox.Show(My.Resources.DatabaseResources.YouMustSpecifyLogFileToImportFromText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ExitMethod2(DebugMode.Method, "no filename")
            Return False
         End If

         If Not File.Exists(.FileName) Then
            LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, .ImportDateUtc, .ImportDateUtc, String.Format(My.Resources.DatabaseResources.LogFileNotFound0Text, .FileName))
            If .SilentMode = False Then MessageBox.Show(String.Format(My.Resources.DatabaseResources.LogFile0DoesNotExistText, .FileName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ExitMethod2(DebugMode.Method, "File does not exist")
            Return False
         End If

         'Prepare the import params: all we care about is the hour
         .ImportDateUtc = .ImportDateUtc.Date.AddHours(.ImportDateUtc.Hour)

         Dim LogFile As New ScheduledLogFile(_MyriadDatabase, _StationId, StationSettings.MainLogs.MediaFieldIsExternalReference, .Progress)
         If .Progress IsNot Nothing Then .Progress.CurrentActionCaption = My.Resources.DatabaseResources.LoadingFileEllipsisText
         ' A SpecificItems value of -1 or less loads the whole file; any other value asks the
         ' loader for that one period.
         If Await LogFile.LoadFileAsync(.FileName, .ImportDateUtc.ToLocalTime, .SilentMode, IIf(.SpecificItems > -1, ScheduledLogFile.LoadPeriodEnum.SpecificHour, ScheduledLogFile.LoadPeriodEnum.All), .SpecificItems) = False Then
            LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, .ImportDateUtc, .ImportDateUtc, String.Format(My.Resources.DatabaseResources.LogFileCouldNotBeRead0Text, .FileName))
            ExitMethod2(DebugMode.Method, "failed to read file")
            Return Nothing
         End If

         Dim logFileItems = LogFile.LogItems
         If logFileItems.Count = 0 Then
            LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, .ImportDateUtc, .ImportDateUtc, String.Format(My.Resources.DatabaseResources.LogFileWasEmpty0Text, .FileName))
            If .SilentMode = False Then MessageBox.Show(My.Resources.DatabaseResources.NoLogItemsWereReadFromFileText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ExitMethod2(DebugMode.Method, "No log items read from file")
            Return False
         End If

         Dim importBaseDateUtc As Date
         ' With no import date, the first item's sequence base time, truncated to its hour,
         ' becomes the base and is written back to params.
         If .ImportDateUtc = Nothing Then
            importBaseDateUtc = logFileItems.First.SequenceBaseDateTimeUtc
            importBaseDateUtc = importBaseDateUtc.Date.AddHours(importBaseDateUtc.TimeOfDay.Hours)
            .ImportDateUtc = importBaseDateUtc
         Else
            importBaseDateUtc = .ImportDateUtc.ToUniversalTime
         End If

         Dim sequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(importBaseDateUtc)

         ' The hour loop below treats logFileItems(index) as the start of each hour, so a file
         ' that does not open with HourStart gets a Live Assist one for the base hour.
         If logFileItems.First.ItemType <> MyriadItemTypes.HourStart Then
            Dim hourStartItem As New ILog.HourStartItem With {.SequenceBase = sequenceBase,
                                                              .HourStartDateTimeUtc = importBaseDateUtc,
                                                              .HourMode = DbCoreShared.QaeModeEnum.LiveAssist}
            logFileItems.Insert(0, hourStartItem.GetAsLogItem(Of LogItem)())
         End If

         Dim importHourCount = logFileItems.Where(Function(l) l.ItemType = MyriadItemTypes.HourStart).Count
         ' Hours are assumed consecutive from the base, e.g. three HourStart items from 10:00 give
         ' a last hour of 12:00.
         Dim maxDateUtc = importBaseDateUtc.AddHours(importHourCount - 1)

         Dim existingHours As New List(Of ILog.HourStartItem)
         Dim HourDateUtc As Date = importBaseDateUtc
         ' Only the single time derived from SpecificItems is checked for an existing hour,
         ' instead of the whole range.
         If .SpecificItems >= 0 Then 'just insert this one hour instead of all of the hours
            HourDateUtc = importBaseDateUtc.Date.AddSeconds(.SpecificItems)
         End If

         Do While HourDateUtc <= maxDateUtc
            Dim hsi = ReadHourStartItem(HourDateUtc, .SilentMode)
            If hsi IsNot Nothing Then existingHours.Add(hsi)
            If .SpecificItems >= 0 Then Exit Do
            HourDateUtc = HourDateUtc.AddHours(1)
         Loop

         ' Without overwrite, any hour already present aborts the import before anything is
         ' written.
         If .OverwriteExisting = False And existingHours.Count > 0 Then
            If .SilentMode = False Then
               ' Each existing hour's local time goes on its own tab-indented line for the message
               ' box; the debug log gets the same text with the line breaks removed.
               Dim s = Environment.NewLine & vbTab & String.Join(Environment.NewLine & vbTab, (From h In existingHours Select HourText = h.HourStartDateTimeUtc.ToLocalTime.ToString).ToArray)
               Append("hours already in log: " & s.Replace(Environment.NewLine, ""), DebugMode.Method, DebugIndent.None)
               LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, .ImportDateUtc, .ImportDateUtc, String.Format(My.Resources.DatabaseResources.HoursAlreadyInLogColon0Text, s))
               MessageBox.Show(String.Format(My.Resources.DatabaseResources.LogFileWasNotImportedBecauseTheseHoursAlreadyExistInLogColon0Text, s), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            ExitMethod2(DebugMode.Method, "some hours already exist in log")
            Return Nothing
         End If

         Dim failed As Boolean = False
         Dim index As Integer = 0
         Dim importedHours As New List(Of Date)

         ' hourStart advances one hour per HourStart item, and index walks logFileItems in step,
         ' so each pass takes one hour's items.
         Dim hourStart As Date = importBaseDateUtc
         Do While hourStart <= maxDateUtc
            If .Progress IsNot Nothing Then
               .Progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Importing0Text, hourStart.ToLocalTime.ToString("g"))
               ' Progress is the share of the hour range already passed, e.g. base 06:00, last
               ' hour 09:00, now 07:00 gives 100*1/3 = 33.3; a single hour shows 0.
               .Progress.CurrentActionProgress = If(maxDateUtc > importBaseDateUtc, 100 * ((hourStart - importBaseDateUtc).TotalHours / (maxDateUtc - importBaseDateUtc).TotalHours), 0)
            End If

            Dim cli As New LogItems
            ' The item at index is always an HourStart here, either the inserted one or the one
            ' that ended the previous pass's inner loop.
            Dim item = logFileItems(index)
            With item
               ' Reference is reset and the sequence is rebased onto the hour being written,
               ' whatever hour the file gave.
               .Reference = 0
               .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourStart)
               .SequenceIndex = HourStartIndex()
            End With
            cli.Add(logFileItems(index))
            index += 1
            ' Collects items until the next HourStart, which stays at index so the next pass opens
            ' with it.
            Do While index < logFileItems.Count
               Dim keep As Boolean = True
               Dim logFileItem = logFileItems(index)
               If logFileItem.ItemType = MyriadItemTypes.HourStart Then
                  Exit Do
               Else
                  With logFileItems(index)
                     .Reference = 0
                     .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourStart)
                     .SequenceIndex = -1
                  End With
                  ' ClearPlays resets play location, time and state and removes the Played flag,
                  ' so items go in as unplayed.
                  If params.ClearPlays Then
                     With logFileItem
                        .PlayedLocation = 0
                        .PlayedDateTime = Nothing
                        .PlayingLocation = 0
                        .PlayingState = LogItemPlayingStateEnum.None
                        .ItemStatus = .ItemStatus And Not LogItemStatusEnum.Played
                     End With
                  End If

                  'Adjust specific item types if being imported from some other data source (e.g. Scott log)
                  Select Case logFileItem.ItemType
                     Case MyriadItemTypes.Break, MyriadItemTypes.CartwallStick, MyriadItemTypes.GSM, MyriadItemTypes.Relay, MyriadItemTypes.RemoteRecord, MyriadItemTypes.VoiceTrack, MyriadItemTypes.EventEnding
                        ' Keeps only the minutes, seconds and milliseconds of the item's reference
                        ' time and places them in the target hour, e.g. 14:23:10 imported into the
                        ' 09:00 local hour becomes 09:23:10 local, then UTC.
                        Dim ts As New TimeSpan(0, 0, logFileItem.ReferenceDateTimeUtc.TimeOfDay.Minutes, logFileItem.ReferenceDateTimeUtc.TimeOfDay.Seconds, logFileItem.ReferenceDateTimeUtc.TimeOfDay.Milliseconds)
                        logFileItem.ReferenceDateTimeUtc = (hourStart.ToLocalTime + ts).ToUniversalTime
                     Case MyriadItemTypes.Media
                        If logFileItem.MediaId = -2 Then
                           keep = False 'Don't import bureau items, they are generally temporary re-arranged items which may contain talk over tracks etc
                           ' The previous kept item's chain is set to Stop in place of the dropped
                           ' item; cli always holds at least the hour start here.
                           If cli.Count > 0 Then cli.Last.ChainType = LogItemChainTypeEnum.Stop
                        End If
                  End Select
                  ' Ids from the file are cleared and resolved again from the database before the
                  ' hour is written.
                  logFileItem.ClearTitleAndArtistIds(True)
                  logFileItem = Nothing
                  If keep = True Then cli.Add(logFileItems(index))
                  index += 1
               End If
            Loop

            ' Only an hour found in existingHours is deleted; failing to delete it marks the
            ' import failed and stops the loop.
            If .OverwriteExisting Then
               If existingHours.Where(Function(h) h.HourStartDateTimeUtc = hourStart).Count > 0 Then
                  If Not Await DeleteHourAsync(hourStart, Nothing, DeleteHoursParams.DeleteHoursReasonEnum.Overwriting, .SilentMode) Then
                     LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, CDate(hourStart.ToLocalTime.ToString), CDate(hourStart.ToLocalTime.ToString), My.Resources.DatabaseResources.CouldNotRemoveExistingHourToOverwriteText)
                     failed = True
                     Exit Do
                  End If
               End If
            End If

            'resolve track titles and artists
            Await _MyriadDatabase.ResolveLogItemsTitleAndArtistIdsAsync(cli)

            ' A failed write stops the loop and triggers the rollback below; only hours that
            ' succeeded are recorded for it.
            If AddHourInternal(hourStart, cli, True, .SilentMode) = False Then
               failed = True
               LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, CDate(hourStart.ToLocalTime.ToString), CDate(hourStart.ToLocalTime.ToString), My.Resources.DatabaseResources.FailedToWriteHourToScheduledLogText)
               Exit Do
            Else
               importedHours.Add(hourStart)
            End If
            If failed Then Exit Do
            hourStart = hourStart.AddHours(1)

         Loop

         ' Rollback deletes only the hours this call added; hours removed for overwriting are not
         ' put back by this code.
         If failed Then
            For Each hr In importedHours
               Await DeleteHourAsync(hr, Nothing, DeleteHoursParams.DeleteHoursReasonEnum.Overwriting, .SilentMode)
            Next
         Else
            ' HourCount is the span from first to last hour, e.g. 10:00 to 12:00 reports 2.
            _MyriadDatabase.MetricsWatcher.TrackEvent("ImportingLogSection", GetPropertiesFromPairsArray("FileType", LogFile.LogFileType.EnumName, "HourCount", ToInvariantString(Math.Round((maxDateUtc - importBaseDateUtc).TotalHours)), "ItemsCount", ToInvariantString(LogFile.LogItems.Count)), Nothing)
         End If

         logFileItems = Nothing
         LogFile = Nothing
         If failed Then
            If .SilentMode = False Then MsgBox(My.Resources.DatabaseResources.AnErrorOccurredDuringImportAllChangesThatWereMadeHaveBeenRolledBackText, MsgBoxStyle.Exclamation)
            ExitMethod2(DebugMode.Method, "Failed during import, rolled back")
            Return False
         Else
            If importedHours.Count > 0 Then
               ' Any exception from the history entry is swallowed, so a completed import still
               ' returns True.
               Try
                  LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, CDate(importedHours.FirstOrDefault.ToLocalTime.ToString), CDate(importedHours.LastOrDefault.ToLocalTime.ToString), String.Format(My.Resources.DatabaseResources.ImportedFromLogFile0Text, .FileName), DirectoryEventStatusEnum.Success)
               Catch ex As Exception
               End Try

            End If
            ExitMethod2(DebugMode.Method, "Success")
            Return True
         End If
      End With

   End Function



   ''' <summary>
   ''' Imports each hour from StartDateUtc to EndDateUtc (skipping restricted hours) from the log
   ''' file that params.LogFilesLocation names for it, downloading it first from FTP or Dropbox, and
   ''' adds it to the log. The result holds the items of every hour added, by hour; it fails when no
   ''' hour could be imported.
   ''' </summary>
   Public Async Function ImportLogAsync(params As ImportLogParams) As Task(Of ImportLogResult)
      ' Result stays False with a FailMessage when params or its location is missing.
      Dim result As New ImportLogResult
      If params Is Nothing OrElse params.LogFilesLocation Is Nothing Then
         result.FailMessage = My.Resources.DatabaseResources.NoParametersSuppliedText
         Return result
      End If
      ' Every reporting mode other than message boxes runs silently.
      Dim silentMode As Boolean = params.Reporting <> ImportLogReportingEnum.Messageboxes
      Dim location As LogFilesLocation = params.LogFilesLocation
      ' Files are cached by name, ignoring case, so several hours in one file trigger one download
      ' and load. A file that failed is cached as Nothing, so later hours skip it without trying
      ' again.
      Dim loadedFiles As New Dictionary(Of String, ScheduledLogFile)(StringComparer.OrdinalIgnoreCase)
      ' Starts on the whole hour; the loop runs up to and including EndDateUtc.
      Dim hourUtc As Date = params.StartDateUtc.Date.AddHours(params.StartDateUtc.Hour)

      Do While hourUtc <= params.EndDateUtc
         If Not params.IsHourRestricted(hourUtc) Then
            Dim fileName As String = location.GetLogFilenames(hourUtc.ToLocalTime, False).FirstOrDefault
            Dim logFile As ScheduledLogFile = Nothing
            ' fileName > "" is False for both "" and Nothing, so hours without a file name skip
            ' loading and fall through to the failure path.
            If fileName > "" AndAlso Not loadedFiles.TryGetValue(fileName, logFile) Then
               Dim download = Await DownloadLogFileAsync(location, fileName, params.Progress)
               If Not download.AnyFailed Then
                  logFile = New ScheduledLogFile(_MyriadDatabase, _StationId, location.MediaFieldIsExternalReference, params.Progress) With {
                     .TreatLogFileTimesAsUtc = location.UseUTCForFilenames}
                  ' The file's date is the hour in UTC or local time, as the location's naming
                  ' uses, shifted by HourOffset when enabled, e.g. local 22:00 with an offset of 3
                  ' gives the next day's date.
                  Dim fileDateLocal As Date = If(location.UseUTCForFilenames, hourUtc, hourUtc.ToLocalTime).AddHours(If(location.UseHourOffset, location.HourOffset, 0)).Date
                  If Not Await logFile.LoadFileAsync(download.LocalFile, fileDateLocal, silentMode, ScheduledLogFile.LoadPeriodEnum.All) Then logFile = Nothing
               End If
               loadedFiles(fileName) = logFile
            End If

            ' A missing or unreadable file gives Nothing, so the hour counts as not added.
            Dim hourItems As List(Of LogItem) = If(logFile Is Nothing, Nothing, Await logFile.GetItemsForHourAsync(hourUtc, Nothing))
            If hourItems IsNot Nothing AndAlso location.RemoveAdsFromBreaks Then hourItems.RemoveAll(Function(li) li.ItemType = MyriadItemTypes.Advert)

            Dim added As Boolean = False
            If hourItems IsNot Nothing AndAlso hourItems.Count > 0 Then
               ' With overwrite, the existing hour is deleted before adding, whatever the delete
               ' returns; nothing is deleted when the file had no items for the hour.
               If params.OverwriteExisting Then Await DeleteHourAsync(hourUtc, Nothing, DeleteHoursParams.DeleteHoursReasonEnum.Overwriting, silentMode)
               Dim resolveItems As New LogItems
               resolveItems.AddRange(hourItems)
               Await _MyriadDatabase.ResolveLogItemsTitleAndArtistIdsAsync(resolveItems)
               added = AddHourInternal(hourUtc, hourItems, True, silentMode)
            End If

            ' A failure entry is written for any hour not added, including hours with no file or
            ' no items.
            If added Then
               Dim hourList As New LogItemsList
               hourList.AddItems(hourItems)
               result.LogItems(hourUtc) = hourList
               If params.LogImportSuccess Then LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, hourUtc, hourUtc, String.Format(My.Resources.DatabaseResources.ImportedFromLogFile0Text, fileName), params.LogEventsAsSystemEvent, DirectoryEventStatusEnum.Success)
            ElseIf params.LogImportFailures Then
               LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogAdded, hourUtc, hourUtc, String.Format(My.Resources.DatabaseResources.LogFileCouldNotBeRead0Text, fileName), params.LogEventsAsSystemEvent, DirectoryEventStatusEnum.Failed)
            End If
         End If
         hourUtc = hourUtc.AddHours(1)
      Loop

      ' The import succeeds when at least one hour was added, even if others failed.
      result.Result = result.LogItems.Count > 0
      ' The message names the path for the start date only, whichever hours failed.
      If Not result.Result Then result.FailMessage = String.Format(My.Resources.DatabaseResources.LogFileCouldNotBeRead0Text, location.GetLogFilePath(params.StartDateUtc.ToLocalTime))
      Return result
   End Function

   ''' <summary>
   ''' The local copy of a log file: the file itself for a folder, else a download into the
   ''' database's Logs folder (Logs\Import\FTP or Logs\Import\Dropbox, keeping the remote path).
   ''' </summary>
   Private Async Function DownloadLogFileAsync(location As LogFilesLocation, fileName As String, progress As ProgressClass) As Task(Of DownloadLogFileResult)
      ' Every branch returns a LocalFile path and AnyFailed; remote sources are downloaded first,
      ' and for any other location type the name is used as a local path.
      Select Case location.LocationType
         Case LogFilesLocation.LocationTypeEnum.FTP
            Dim localFile As String = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Import", "FTP") & New Uri(fileName).LocalPath.Replace("/", "\")
            ' Creates the whole folder chain and does nothing if it already exists, so a new
            ' remote path can be downloaded.
            Directory.CreateDirectory(Path.GetDirectoryName(localFile))
            Using ftpHelper As New FtpHelper(location.FtpHost, location.FtpPassiveMode, location.FtpUsername, location.FtpPassword)
               Dim downloaded = Await ftpHelper.DownloadFtpFileAsync(New Uri(fileName).LocalPath, localFile, progress)
               Return New DownloadLogFileResult(downloaded) With {.LocalFile = localFile, .AnyFailed = Not downloaded.Result}
            End Using
         Case LogFilesLocation.LocationTypeEnum.Dropbox
            ' The Dropbox path is appended with its slashes turned into backslashes, mirroring the
            ' remote folders under Import\Dropbox.
            Dim localFile As String = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Import", "Dropbox") & fileName.Replace("/", "\")
            Directory.CreateDirectory(Path.GetDirectoryName(localFile))
            Using dropboxHelper As New LogFilesDropboxHelper(location)
               Dim downloaded = Await dropboxHelper.DownloadFileAsync(fileName, localFile, progress)
               Return New DownloadLogFileResult(downloaded) With {.LocalFile = localFile, .AnyFailed = Not downloaded.Result}
            End Using
         Case Else
            ' The file is used where it is, and it counts as failed only when it does not exist.
            Return New DownloadLogFileResult With {.LocalFile = fileName, .AnyFailed = Not File.Exists(fileName)}
      End Select
   End Function

End Class
