' Reads a station's shared playout log between two dates and passes the items to each active
' station export, then counts how many exports succeeded. GetStationExporter maps an export type
' to a concrete exporter. SendToStationExportsAsync first builds an exporter for every usable
' entry and merges the extra log detail they ask for. It then reads the log once, in a way that
' depends on that merged request, and runs each exporter's WriteLogItemsAsync on the thread pool
' in batches of at most five. Per-export and overall progress items are updated along the way, and
' exporter references on the entries are cleared when the call ends.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.StationExports.EncoDAD
Imports GaldeLio.MyriadDatabaseCore6.StationExports.GenericText
Imports GaldeLio.MyriadDatabaseCore6.StationExports.mAirList
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Myriad
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Nexgen
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayItLive
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayoutONE
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Rcs
Imports GaldeLio.MyriadDatabaseCore6.StationExports.StationPlaylist
Imports GaldeLio.MyriadDatabaseCore6.StationExports.WideOrbit

Namespace StationExports
Public Class StationExporter
  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler _
  Implements INotifyPropertyChanged.PropertyChanged


  ''' <summary>
  ''' Protected Friend, so derived classes and code in the same assembly can raise PropertyChanged
  ''' with the affected property name.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub


  ''' <summary>
  ''' The database and station given here are the only state the export run uses to locate the
  ''' shared playout log.
  ''' </summary>
  Public Sub New(database As MyriadDatabase, info As StationInfo)
    _MyriadDatabase = database
    _StationInfo = info
  End Sub


  Private ReadOnly _MyriadDatabase As MyriadDatabase
  Private ReadOnly _StationInfo As StationInfo

#Region "Station Exports"

  ''' <summary>
  ''' Get an instance of a specific Station Export class
  ''' </summary>
  Public Shared Function GetStationExporter(exportType As StationExportTypeEnum, database As MyriadDatabase, settings As IStationExportSettings, progress As ProgressItem) As StationExportBase

    ' Each case casts the settings with DirectCast, so the settings object must be of the matching
    ' settings class or an InvalidCastException is thrown.
    Select Case exportType
      ' No exporter exists for this type, so it falls through to Return Nothing and is reported by
      ' the caller as unsupported.
      Case StationExportTypeEnum.MyriadDatabaseStation
        ' Do nothing

      Case StationExportTypeEnum.MyriadMainLogFile
        Return New MyriadMainLogFileStationExport(database, DirectCast(settings, MyriadMainLogFileStationExportSettings), progress)

      Case StationExportTypeEnum.MyriadAdvertLogFile
        Return New MyriadAdvertLogFileStationExport(database, DirectCast(settings, MyriadAdvertLogFileStationExportSettings), progress)

      Case StationExportTypeEnum.EncoDADFile
        Return New EncoDADStationExport(database, DirectCast(settings, EncoDADStationExportSettings), progress)

      Case StationExportTypeEnum.mAirListPlaylistFile
        Return New mAirListPlaylistStationExport(database, DirectCast(settings, mAirListPlaylistStationExportSettings), progress)

      Case StationExportTypeEnum.WideOrbitAfrLogFile
        Return New WideOrbitAfrStationExport(database, DirectCast(settings, WideOrbitAfrStationExportSettings), progress)

      Case StationExportTypeEnum.NexgenLogFile
        Return New NexgenStationExport(database, DirectCast(settings, NexgenStationExportSettings), progress)

      Case StationExportTypeEnum.PlayItLiveFile
        Return New PlayItLiveStationExport(database, DirectCast(settings, PlayItLiveStationExportSettings), progress)

      Case StationExportTypeEnum.StationPlaylistLogFile
        Return New StationPlaylistStationExport(database, DirectCast(settings, StationPlaylistStationExportSettings), progress)

      ' All six generic text variants are built by the same exporter class from the same settings
      ' type.
      Case StationExportTypeEnum.GenericTextFile, StationExportTypeEnum.GenericTextIxdeLinFile, StationExportTypeEnum.GenericTextMediaFieldOnlyFile, StationExportTypeEnum.GenericTextCsvFile, StationExportTypeEnum.GenericTextTsvFile, StationExportTypeEnum.GenericTextPipeFile
        Return New GenericTextStationExport(database, DirectCast(settings, GenericTextStationExportSettings), progress)

      Case StationExportTypeEnum.PlayoutONEMusicLogFile
        Return New PlayoutONEStationExport(database, DirectCast(settings, PlayoutONEStationExportSettings), progress)

      Case StationExportTypeEnum.PlayoutONETrafficLogFile
        Return New PlayoutONETrafficStationExport(database, DirectCast(settings, PlayoutONETrafficStationExportSettings), progress)

      Case StationExportTypeEnum.RcsZettaAsciiConLogFile
        Return New RcsZettaAsciiConStationExport(database, DirectCast(settings, RcsZettaAsciiConStationExportSettings), progress)

    End Select

    ' Nothing means the type has no exporter here; SendToStationExportsAsync turns this into a
    ' fail message on that entry.
    Return Nothing

  End Function


  ''' <summary>
  ''' Sends the MyriadLog for the specified date to all the TaskStationExports
  ''' </summary>
  Public Async Function SendToStationExportsAsync(params As SendToStationExportsParams, ct As CancellationToken) As Task(Of IntegerResult)
    ' Early returns before the Try call ExitMethod2 themselves; every later path reaches it
    ' through the Finally block.
    EnterMethod2()
    If params Is Nothing Then
      ExitMethod2(, "No parameters supplied ")
      Return New IntegerResult With {.FailMessage = My.Resources.DatabaseResources.NoParametersWereSuppliedText}
    End If
    ' An empty station list is not a failure: it returns a count of zero.
    If params?.Stations Is Nothing OrElse HasItems(params.Stations) = False Then
      ExitMethod2(, $"No Station Exports listed, finished.")
      Return New IntegerResult(0)
    End If

    Dim playoutLog = _MyriadDatabase.GetSharedPlayoutLog(_StationInfo.StationId, True)
    If playoutLog Is Nothing Then
      ExitMethod2(, $"No Playout Log found for Station {_StationInfo.StationId}")
      Return New IntegerResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.NoPlayoutLogFoundForStationText, _StationInfo.StationId)}
    End If


    Try
      ' The read range runs from the sequence computed for StartDateUtc to the last-index sequence
      ' for EndDateUtc; both are fixed before any exporter is built.
      Dim startSequence = MyriadLog.GetSequenceWithHourStartIndex(params.StartDateUtc)
      Dim endSequence = MyriadLog.GetSequenceWithLastIndex(params.EndDateUtc)
      ' Collects the additional-info flags of all exporters with Or, so one log read serves them
      ' all; if one needs flag A and another flag B, the read asks for A Or B.
      Dim requireAdditionalInfoType As LogItemAdditionalInfoEnum = 0
      ' First pass: create exporters only for active entries with settings; other entries get no
      ' new exporter and are skipped later.
      For Each stationExportFormat In params.Stations
        ' Cancellation is checked before each entry; the Finally block still clears the exporters.
        If ct.IsCancellationRequested = True Then
          Append("Cancelled, exiting")
          Return New IntegerResult With {.FailMessage = Localisation.My.Resources.GeneralResources.CancelledByUserText}
        End If

        If stationExportFormat.IsActive = True AndAlso stationExportFormat.Settings IsNot Nothing Then
          ' The result is reset before the factory call, so an unsupported type leaves a failed
          ' result carrying the message.
          stationExportFormat.ExportResult = New BooleanResult
          Dim exporter = GetStationExporter(stationExportFormat.Settings.ExportType, _MyriadDatabase, stationExportFormat.Settings, stationExportFormat.Progress)
          If exporter Is Nothing Then
            stationExportFormat.ExportResult.FailMessage = String.Format(My.Resources.DatabaseResources.ValueThisNotSupportedExportFormatText, stationExportFormat.Settings.ExportType)
            Continue For
          End If
          stationExportFormat.Exporter = exporter

          ' A Nothing or None answer adds no flags to the merged request.
          Dim addlitemtype = stationExportFormat.Exporter.RequiresAdditionalInfo()
          If addlitemtype Is Nothing = False Then
            addlitemtype = stationExportFormat.Exporter.RequiresAdditionalInfo()
            If addlitemtype.Value <> LogItemAdditionalInfoEnum.None Then
              requireAdditionalInfoType = requireAdditionalInfoType Or stationExportFormat.Exporter.RequiresAdditionalInfo().Value
            End If
          End If
        End If
      Next

      ' When any exporter needs additional info, full log items are read with the merged flags;
      ' otherwise only basic display items are read for the hour range.
      If requireAdditionalInfoType > 0 Then
        Dim result = Await playoutLog.ReadItemsAsync(startSequence, endSequence, requireAdditionalInfoType, Nothing)
        If result Is Nothing Then
          Append($"No items read from the Log")
          Return New IntegerResult With {.FailMessage = My.Resources.DatabaseResources.NoItemsWereReadFromLogText}
        End If

        ' A read failure aborts every export and returns the read's own failure.
        If Not result?.FailOrExceptionMessage = "" Then
          Append(result.ToString)
          Return New IntegerResult(result)
        End If

        params.AllItems = result.Result?.LogItems
      Else
        Dim allItemsList = Await playoutLog.ReadDisplayItemsForHoursAsync(startSequence.SequenceBase, endSequence.SequenceBase, False, ReadDisplayItemsInfoEnum.Basic, ct, True)
        params.AllItems = New LogItems(allItemsList)
      End If

      ' Reading is finished here, so the read progress is set to complete and the send progress
      ' starts from zero.
      If params.ReadLogProgress IsNot Nothing Then
        params.ReadLogProgress.Success = ProgressItem.SuccessEnum.Success
        params.ReadLogProgress.Progress = 100
      End If

      If params.SendLogProgress IsNot Nothing Then
        params.SendLogProgress.Caption = My.Resources.DatabaseResources.SendingExportsEllipsisText
        params.SendLogProgress.Success = ProgressItem.SuccessEnum.Unknown
        params.SendLogProgress.Progress = 0
      End If

      Dim tasks = New List(Of Task)
      ' Each successful export adds an equal share of 100, counted over all entries including
      ' inactive ones; with 4 entries each adds 25, with 3 each adds about 33.3.
      Dim progress = 100 / params.Stations.Count
      ' Guards the shared send progress, which several export tasks may update at once.
      Dim lockObject = New Object
      For Each stationExportFormat In params.Stations
        If ct.IsCancellationRequested = True Then
          Append("Cancelled, exiting")
          Return New IntegerResult With {.FailMessage = Localisation.My.Resources.GeneralResources.CancelledByUserText}
        End If

        ' Entries that are inactive, have no settings, or had an unsupported type have no exporter
        ' and start no task.
        If stationExportFormat.Settings Is Nothing OrElse stationExportFormat.Exporter Is Nothing Then Continue For
        Dim exportTask = Task.Run(Async Function()
                                    Append($"Exporting to  '{stationExportFormat.Settings.ExportType}:{stationExportFormat.Settings.Summary}'")
                                    Dim result = Await stationExportFormat.Exporter.WriteLogItemsAsync(params.AllItems.ToList)
                                    ' A missing or failed result marks the entry failed, a zero
                                    ' result marks it unknown but complete with a False result,
                                    ' and any other result marks it successful.
                                    If result Is Nothing OrElse Not result?.FailOrExceptionMessage = "" Then
                                      If stationExportFormat.Progress IsNot Nothing Then stationExportFormat.Progress.Success = ProgressItem.SuccessEnum.Failure
                                      stationExportFormat.ExportResult = New BooleanResult(result)
                                    ElseIf result.Result = 0 Then
                                      If stationExportFormat.Progress IsNot Nothing Then
                                        stationExportFormat.Progress.Success = ProgressItem.SuccessEnum.Unknown
                                        stationExportFormat.Progress.Progress = 100
                                      End If
                                      stationExportFormat.ExportResult = New BooleanResult(False)
                                    Else
                                      If Not stationExportFormat.Progress Is Nothing Then
                                        stationExportFormat.Progress.Success = ProgressItem.SuccessEnum.Success
                                        stationExportFormat.Progress.Progress = 100
                                      End If
                                      If params.SendLogProgress IsNot Nothing Then
                                        SyncLock lockObject
                                          ' The clamp keeps rounding of the fractional shares from
                                          ' pushing the total past 100.
                                          params.SendLogProgress.Progress += progress
                                          If params.SendLogProgress.Progress > 100 Then params.SendLogProgress.Progress = 100
                                        End SyncLock
                                      End If
                                      stationExportFormat.ExportResult = New BooleanResult(True)
                                    End If
                                  End Function, ct)

        tasks.Add(exportTask)

        ' Waiting for each batch of five before starting more keeps at most five exports running
        ' at the same time.
        If tasks.Count >= 5 Then
          Await Task.WhenAll(tasks)
          tasks.Clear()
        End If
      Next
      ' Waits for the last, partly filled batch.
      If tasks.Count > 0 Then Await Task.WhenAll(tasks)

      ' Counts only entries that had an exporter and a successful result; this runs before the
      ' Finally block clears the exporters.
      Dim countResult = New IntegerResult(params.Stations.Where(Function(task) task.Exporter IsNot Nothing AndAlso IsSuccess(task.ExportResult)).Count)
      If params.SendLogProgress IsNot Nothing Then
        ' With no successes the overall progress is marked as failed and its value is left where
        ' it was.
        If countResult.Result = 0 Then
          params.SendLogProgress.Success = ProgressItem.SuccessEnum.Failure
        ElseIf countResult.Result > 0 Then
          params.SendLogProgress.Success = ProgressItem.SuccessEnum.Success
          params.SendLogProgress.Progress = 100
        End If
      End If

      Return countResult

    Catch ex As Exception
      ' Exceptions from the log read or rethrown by Task.WhenAll from an export task end the whole
      ' run with a failure result.
      Dim errmsg = ReportError($"sending the Scheduled Log to a Station Export", ex, True, True)
      Return New IntegerResult(errmsg, ex)

    Finally
      ' Exporters are dropped from every entry on every exit path after the parameter checks,
      ' while each entry's ExportResult stays for the caller to inspect.
      For Each stationExportFormat In params.Stations
        stationExportFormat.Exporter = Nothing
      Next
      ExitMethod2()
    End Try
  End Function

#End Region


End Class
End Namespace
