' Refreshes the engine's traffic report from the station's configured traffic provider on a timer.
' The timer handler awaits one read, discards its errors, and then restarts the timer, so reads
' run one after another. ReadLatestTrafficAsync checks the settings, blocks a second read with a
' flag, and sets LatestTrafficReport and TrafficInfoLevel through the WPF dispatcher. A fetched
' report replaces the current one only when its update time is later.
Option Explicit On
Option Strict On

Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6.Logging
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic

Namespace SmartInfo

    Partial Public Class SmartInfoEngine
        Implements ComponentModel.INotifyPropertyChanged, IDisposable

#Region "Traffic"

        Private Async Sub _TrafficTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles _TrafficTimer.Elapsed
            ' Errors from the read are dropped so that the timer restart below still runs.
            Try
                Await ReadLatestTrafficAsync(True)
            Catch ex As Exception
            End Try
            Try
                ' The timer is restarted only after the read completes, so reads do not overlap,
                ' and also after a failed read. It is not restarted once the internet services
                ' settings are gone.
                If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices IsNot Nothing Then _TrafficTimer?.Start()
            Catch
            End Try
        End Sub

        Private Async Function ReadLatestTrafficAsync(silentMode As Boolean) As Task(Of Boolean)

            ' Returning here also means the timer handler will not restart the timer.
            If MyriadDatabaseBasic?.DatabaseSettings?.InternetServices Is Nothing Then Return False

            ' A negative StationId is clamped to 0 before the station lookup.
            Dim StationSettings As StationSettings = MyriadDatabaseBasic.GetStationSettings(ModGeneral.Max(StationId, 0), True)

            ' Missing settings or provider None clear the report and mark the traffic info
            ' disabled.
            If StationSettings?.InternetServices Is Nothing OrElse StationSettings.Traffic Is Nothing OrElse
               StationSettings.Traffic.Provider = StationSettings.TrafficProviderEnum.None Then

                LatestTrafficReport = Nothing
                TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
                Return False
            End If

            ' Without a WPF application dispatcher no state can be set, so the read is skipped.
            If Application.Current?.Dispatcher Is Nothing Then Return False
            ' A read already in progress makes this call return False instead of starting a second
            ' one.
            If _ReadingTrafficInProgress Then Return False
            _ReadingTrafficInProgress = True
            Try

            ' The loading state is shown only before the first report.
            If LatestTrafficReport Is Nothing Then

                Await Application.Current.Dispatcher.InvokeAsync(AddressOf SetTrafficLoading)

            End If

            Dim NewTraffic As Traffic.TrafficReport = Nothing

            Try
                ' The listed providers are read directly. Any other provider needs _Settings;
                ' without it, NewTraffic stays Nothing and the error state is set.
                Select Case StationSettings.Traffic.Provider
                    Case MyriadDatabaseCore6.StationSettings.TrafficProviderEnum.ILMGrid,
                         MyriadDatabaseCore6.StationSettings.TrafficProviderEnum.RtaIreland,
                         MyriadDatabaseCore6.StationSettings.TrafficProviderEnum.Sanral
                        NewTraffic = Await _TrafficProvider.ReadFromSourceAsync(silentMode)

                    Case Else
                        If _Settings Is Nothing Then Exit Select

                        NewTraffic = Await _TrafficProvider.ReadFromSourceAsync(silentMode)
                End Select
            Catch ex As Exception
                'leave traffic null
            End Try

            If NewTraffic Is Nothing Then
                Await Application.Current.Dispatcher.InvokeAsync(AddressOf SetTrafficError)

            Else
                'we have fresh data, is it newer than the last lot?

                If NewTraffic.LastUpdatedUtc = Nothing Then
                    ' With no overall time, the report takes its newest incident's time; for
                    ' example, incidents updated at 10:00 and 10:05 give 10:05. No incidents
                    ' leaves the time unset.
                    Dim LatestItem = (From i In NewTraffic.Incidents
                                      Order By i.LastUpdatedUtc Descending
                                      Select i).
                                FirstOrDefault()

                    If LatestItem IsNot Nothing Then NewTraffic.LastUpdatedUtc = LatestItem.LastUpdatedUtc
                End If


                ' A report with the same timestamp as the current one is ignored.
                If _LatestTrafficReport Is Nothing OrElse NewTraffic.LastUpdatedUtc > _LatestTrafficReport.LastUpdatedUtc Then

                    Try
                        '----- these changes need to be in the original function on the GUI thread
                        Await Application.Current.Dispatcher.InvokeAsync(
                                 Sub()
                                     LatestTrafficReport = NewTraffic
                                     TrafficInfoLevel = SmartInfoItem.InformationLevelEnum.Results
                                 End Sub)
                    Catch ex As Exception
                    End Try

                End If

            End If

            Finally
                ' The flag is cleared even when a read or dispatcher call throws.
                _ReadingTrafficInProgress = False
            End Try

            ' True means a read was attempted, even if it failed or returned older data.
            Return True
        End Function
#End Region

    End Class


End Namespace
