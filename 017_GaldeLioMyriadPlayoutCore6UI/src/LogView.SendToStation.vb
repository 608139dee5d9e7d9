' Sends the log shown in this view to an outside playout system, picked by the given export
' settings. On the UI thread it checks entitlement, tracks a usage metric and finds the sequence
' range of the local day around the highlighted item. It then asks whether to export the whole day
' or one hour and builds the matching export object. When an app callback exists, a docked
' progress bar shares its cancellation token source and its reading-log progress item with the
' export. The heavy work then runs in StationExportWork on a worker thread, and the bar is
' released on every path that reaches the Try block.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.HardCoreClient
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.StationExports.EncoDAD
Imports GaldeLio.MyriadDatabaseCore6.StationExports.GenericText
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Myriad
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Nexgen
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayItLive
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayoutONE
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Rcs
Imports GaldeLio.MyriadDatabaseCore6.StationExports.WideOrbit
Imports GaldeLio.MyriadDatabaseCore6.StationExports.mAirList
Imports GaldeLio.Common6.Adif
Imports GaldeLio.MyriadDatabaseCore6.StationExports.StationPlaylist
Imports GaldeLio.MyriadMediaEngineCore6.UI

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl

#Region " Station Exports "

    ''' <summary>
    ''' As an Async Sub this returns to its caller at the first Await, so outcomes reach the user
    ''' only through message boxes, ReportError and the progress bar. If Settings is Nothing, the
    ''' call does nothing.
    ''' </summary>
    Private Async Sub SendToStationExportAsync(Settings As StationExportSettingsBase)
        If Settings IsNot Nothing Then
            ' An export needs the full MyriadDatabase and a MyriadLog. With a basic database or
            ' any other log type, the method ends quietly.
            Dim myriadDatabase As MyriadDatabase = TryCast(_MyriadDatabaseBasic, MyriadDatabase)
            If myriadDatabase IsNot Nothing AndAlso TypeOf _Log Is MyriadLog Then
                'THIS LOGVIEW IS SHARED BY MULTIPLE CONCURRENT LOGVIEWS 
                'SO WE MUST CAPTURE ALL THE DATA WE WILL USE BEFORE WE 
                'OPEN UP ANY WINDOWS WHICH MAY CHANGE THE DATA WE NEED TO EXPORT
                Dim exportEntireDayNotJustOneHour As Boolean
                ' Declared outside the Try so that the Finally block can release whatever progress
                ' bar gets created.
                Dim sendToStationExportProgressClass As ProgressClass
                Dim sendToStationExportGettingLogProgressItem As ProgressItem

                'CHECK USER IS ENTITLED TO SEND TO STATION EXPORT
                Dim booleanResult As BooleanResult = Await myriadDatabase.CheckStationExportFormatsEntitlementsAsync(StationId)
                ' Entitlement is checked for StationId before anything is shown or tracked. On
                ' failure the result's message is shown, or an empty string if the result itself
                ' is Nothing, and the export stops.
                If IsSuccess(booleanResult) = False Then
                    MessageBox.Show(If(booleanResult?.FailOrExceptionMessage(), ""), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If

                'TRACKING METRICS
                Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New System.Diagnostics.StackTrace())
                Dim trackingMetrics As New Dictionary(Of String, String)
                trackingMetrics.Add("callerType", callerType.ToString())
                trackingMetrics.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString())
                trackingMetrics.Add("exportType", Settings.ExportType.EnumName)
                MetricsWatcher.TrackEvent("SendToStationExport", trackingMetrics, Nothing)

                'CHECK USER WANTS TO EXPORT ENTIRE DAY OR JUST A HOUR
                'IF LOG CONTAINS DATA IN ALL HOURS OF DAY
                If _VisibleLogViewItems.HighlitItem IsNot Nothing Then
                    ' This is reached only when an item is highlighted. Otherwise the method ends
                    ' after the metric, with no export and no message.
                    Dim logToExport As MyriadLog = CType(_Log, MyriadLog)
                    Dim selectedLogItem As LogItemViewModel = CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel)
                    Dim selectedHour As DateTime = selectedLogItem.LogItem.SequenceBaseDateTimeUtc
                    ' Despite its name, selectedHour becomes the start of the local calendar day
                    ' holding the item, expressed in UTC. Example: at UTC+2, an item at 23:30 UTC
                    ' is 01:30 local on the next day, so the result is that next day's local
                    ' midnight, which is 22:00 UTC.
                    selectedHour = selectedHour.ToLocalTime.Date.ToUniversalTime
                    Dim startSequence = MyriadLog.GetSequenceWithHourStartIndex(selectedHour)
                    ' The end is one second before the next local midnight, so start and end
                    ' together span the whole local day. ToUniversalTime changes nothing here,
                    ' because AddDays and AddSeconds keep the Utc kind.
                    Dim endSequence = MyriadLog.GetSequenceWithLastIndex(selectedHour.AddDays(1).AddSeconds(-1).ToUniversalTime)

                    'ASK USER TO CONFIRM
                    Select Case MessageBox.Show(My.Resources.PlayoutStringResources.DoYouWantToExportEntireDayRatherThanJustThisSelectedHourPressNoToExportJustSelectedHourText, GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                        ' Yes exports the whole day and No only the highlighted hour. Cancel,
                        ' which is also returned when the dialog is closed, stops before any
                        ' progress bar appears.
                        Case MessageBoxResult.Yes
                            exportEntireDayNotJustOneHour = True
                        Case MessageBoxResult.No
                            exportEntireDayNotJustOneHour = False
                        Case MessageBoxResult.Cancel
                            Exit Sub
                    End Select

                    ' Reset to Nothing so that Finally releases a bar only if one is actually
                    ' created below.
                    sendToStationExportProgressClass = Nothing
                    sendToStationExportGettingLogProgressItem = Nothing

                    Try

                        Dim stationExport As StationExportBase = Nothing
                        ' The token source is handed to the progress bar so that its Cancel button
                        ' can signal the worker. Without AppCallback there is no bar, and nothing
                        ' in this method cancels the token.
                        Dim cancellationTokenSource As New CancellationTokenSource
                        Dim cancellationToken As CancellationToken = cancellationTokenSource.Token

                        'SHOW PROGRESS
                        If AppCallback IsNot Nothing Then
                            sendToStationExportProgressClass = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Indeterminate)
                            sendToStationExportProgressClass.CancellationTokenSource = cancellationTokenSource
                            sendToStationExportProgressClass.ShowCancel = True
                            sendToStationExportProgressClass.MultiLineCaption = String.Format(My.Resources.PlayoutStringResources.SendingLogTo0Text, Settings.Description)
                            sendToStationExportGettingLogProgressItem = New ProgressItem(My.Resources.PlayoutStringResources.ReadingLogText)
                            ' This reading-log item is the only action added, so each
                            ' Actions.LastOrDefault below hands it to the export. Without
                            ' AppCallback the ?. chain yields Nothing, and the export gets no
                            ' progress item.
                            sendToStationExportProgressClass.AddAction(sendToStationExportGettingLogProgressItem)

                            AppCallback.DisplayDockedProgressBar(Me, sendToStationExportProgressClass)
                        End If

                        'GET STATION EXPORT
                        Select Case Settings.ExportType

                            ' Exit Sub inside the Try still runs Finally, so a progress bar that
                            ' is already showing is released for this unsupported type too.
                            Case StationExportTypeEnum.MyriadDatabase
                                MessageBox.Show(My.Resources.PlayoutStringResources.ExportingToMyriadDatabaseNotYetSupportedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                                Exit Sub

                            Case StationExportTypeEnum.MyriadMainLogFile
                                ' Each branch casts Settings to the settings class of its
                                ' exporter. If Settings is of another class, CType throws, and the
                                ' Catch below reports the failure.
                                stationExport = New Myriad.MyriadMainLogFileStationExport(myriadDatabase, CType(Settings, Myriad.MyriadMainLogFileStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.MyriadAdvertLogfile
                                stationExport = New Myriad.MyriadAdvertLogFileStationExport(myriadDatabase, CType(Settings, Myriad.MyriadAdvertLogFileStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.EncoDAD
                                stationExport = New EncoDADStationExport(myriadDatabase, CType(Settings, EncoDADStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.MAirListPlaylist
                                stationExport = New mAirListPlaylistStationExport(myriadDatabase, CType(Settings, mAirListPlaylistStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.WideOrbitAfr
                                stationExport = New WideOrbitAfrStationExport(myriadDatabase, CType(Settings, WideOrbitAfrStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            ' All six generic and playlist text variants, whether hourly, on the
                            ' hour now or on item start, share one exporter. Its settings object
                            ' supplies the variant.
                            Case StationExportTypeEnum.GenericTextEveryHour, StationExportTypeEnum.PlaylistTextOnHourNow,
                                 StationExportTypeEnum.PlaylistTextEveryHour, StationExportTypeEnum.GenericTextOnHourNow, StationExportTypeEnum.PlaylistTextOnItemStart,
                                 StationExportTypeEnum.GenericTextOnItemStart
                                stationExport = New GenericTextStationExport(myriadDatabase, CType(Settings, GenericTextStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.Nexgen
                                stationExport = New NexgenStationExport(myriadDatabase, CType(Settings, NexgenStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.PlayItLive
                                stationExport = New PlayItLiveStationExport(myriadDatabase, CType(Settings, PlayItLiveStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.PlayoutONE
                                stationExport = New PlayoutONEStationExport(myriadDatabase, CType(Settings, PlayoutONEStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            ' PlayoutOneOnHourNow uses the traffic exporter with its own settings
                            ' class, not the plain PlayoutONE exporter.
                            Case StationExportTypeEnum.PlayoutOneOnHourNow
                                stationExport = New PlayoutONETrafficStationExport(myriadDatabase, CType(Settings, PlayoutONETrafficStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.RcsAsciiCon
                                stationExport = New RcsZettaAsciiConStationExport(myriadDatabase, CType(Settings, RcsZettaAsciiConStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            Case StationExportTypeEnum.StationPlaylistEveryHourAdif314StationExport
                                stationExport = New StationPlaylistStationExport(myriadDatabase, CType(Settings, StationPlaylistStationExportSettings), sendToStationExportProgressClass?.Actions?.LastOrDefault)

                            ' Any other export type is refused with a warning naming the settings
                            ' description. Because this is inside the Try, the bar shown above is
                            ' still released.
                            Case Else
                                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.StationExport0NotSuitableForStationLogsText, Settings.Description), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                                Exit Sub
                        End Select

                        'wait
                        Await Task.Run(Function() StationExportWork(logToExport, stationExport, cancellationToken, exportEntireDayNotJustOneHour, selectedHour, startSequence, endSequence, sendToStationExportGettingLogProgressItem, sendToStationExportProgressClass))

                    Catch ex As Exception
                        ' Exceptions thrown inside StationExportWork come back through the awaited
                        ' Task.Run and land here, together with cast or construction failures from
                        ' the Select Case.
                        ReportError(My.Resources.PlayoutStringResources.SendingLogToPlayoutStationText, ex, False, True)
                    Finally
                        ' The class is non-Nothing only when AppCallback supplied a bar. The bar
                        ' is released after the worker finishes, fails or was never started.
                        If sendToStationExportProgressClass IsNot Nothing Then
                            AppCallback.ReleaseDockedProgressBar(Me, sendToStationExportProgressClass)
                        End If
                    End Try
                End If

            End If
        End If
    End Sub

#End Region

End Class
