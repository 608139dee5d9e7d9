Imports GaldeLio.Common6
Imports GaldeLio.Common6.ControlCommands
Imports GaldeLio.Common6.UI.Extensions
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadCore6.Extensions
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Extensions
Imports Http
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6.Connections.Requests

Namespace Connections.SignalR

    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

#Region "Properties"

#End Region

#Region "Methods"

        Protected Overrides Async Function DoConnectionStartedWorkAsync(silentMode As Boolean) As Task(Of ConnectResultEnum)
            ___BRDebug.EnterMethod2(DebugMode.Connections, "")
            If ConnectingViaRESProxy Then
                '#################################################
                '# CONNECTING VIA MYRIAD SERVER, NOT VIA PLAYOUT #
                '#################################################

                Try
                    Dim stationList = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of DatabaseDescription)))("ReadDatabases")
                    If stationList Is Nothing Then
                        ReportError(My.Resources.PlayoutStringResources.ReadingListAvailableDatabasesText,
                                    My.Resources.PlayoutStringResources.NoInformationWasReceivedText,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "Read DBs failed - no result")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    If stationList.Result Is Nothing Then
                        ReportError(My.Resources.PlayoutStringResources.ReadingListAvailableDatabasesText,
                                    stationList.ToString,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "Read DBs failed - " & stationList.FailOrExceptionMessage)
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    'by default grab the first database in the list (only one is supported at a time now
                    Dim dbList = stationList.Result.Select(Function(r) r.DBName)
                    Dim openDBResult = Await _HubProxy.Invoke(Of BooleanResult)("OpenDatabase", dbList.FirstOrDefault)
                    If openDBResult Is Nothing Then
                        ReportError(My.Resources.PlayoutStringResources.SelectingDatabaseText,
                                    My.Resources.PlayoutStringResources.NoInformationWasReceivedText,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "OpenDatabase failed - no result")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    If openDBResult.Result = False Then
                        ReportError(My.Resources.PlayoutStringResources.SelectingDatabaseText,
                                    openDBResult.FailOrExceptionMessage,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "OpenDatabase failed - " & openDBResult.FailOrExceptionMessage)
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    Dim openStationResult = Await _HubProxy.Invoke(Of BooleanResult)("OpenStation", _MultiStationId)
                    If openStationResult Is Nothing Then
                        ReportError(My.Resources.PlayoutStringResources.SelectingStationText,
                                    My.Resources.PlayoutStringResources.NoInformationWasReceivedText,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "OpenStation failed - no result")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    If openStationResult.Result = False Then
                        ReportError(My.Resources.PlayoutStringResources.SelectingStationText,
                                    openStationResult.FailOrExceptionMessage,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "OpenStation failed - " & openStationResult.FailOrExceptionMessage)
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    Dim connectResult = Await _HubProxy.Invoke(Of ObjectResult(Of ConnectResultEnum))("ConnectToOnAirPlayout")
                    If connectResult Is Nothing Then
                        ReportError(My.Resources.PlayoutStringResources.ConnectingToOnairMyriadPlayoutText,
                                    My.Resources.PlayoutStringResources.NoInformationWasReceivedText,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "Connect To OAC failed - no result")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    If connectResult.Result <> ConnectResultEnum.Ok Then
                        ReportError(My.Resources.PlayoutStringResources.ConnectingToOnairMyriadPlayoutText,
                                    connectResult.ToString,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "GetSettings failed - " & connectResult.FailOrExceptionMessage)
                        Return ConnectResultEnum.OnAirMyriadDatabaseIncorrect
                    End If

                Catch ex As Exception
                    ReportError(My.Resources.PlayoutStringResources.ConnectingToDatabaseOnAirComputerText,
                                ex,
                                silentMode, False)
                    Dim dummy = DisconnectAsync()
                    ___BRDebug.ExitMethod2(DebugMode.Connections, "GetSettings failed")
                    Return ConnectResultEnum.OnAirMyriadConnectFail
                End Try
            End If

            Try
                ___BRDebug.Append("Connected: Retrieving Settings", DebugMode.Connections, DebugIndent.None)

                Dim getSettings = Await _HubProxy.Invoke(Of ObjectResult(Of IPlayoutManager.Settings))("GetSettings")
                If getSettings?.Result Is Nothing Then
                    ReportError(My.Resources.PlayoutStringResources.GettingSettingsFromMyriadPlayoutText,
                                getSettings?.FailOrExceptionMessage,
                                silentMode)
                    ___BRDebug.ExitMethod2(DebugMode.Connections, "GetSettings failed - " & CStr(getSettings?.FailOrExceptionMessage))
                    Return ConnectResultEnum.OnAirMyriadConnectFail
                Else
                    RemoteSettings = getSettings?.Result
                End If

            Catch ex As Exception
                ReportError(My.Resources.PlayoutStringResources.GettingSettingsFromMyriadPlayoutText,
                            ex,
                            silentMode, False)
                Dim dummy = DisconnectAsync()
                ___BRDebug.ExitMethod2(DebugMode.Connections, "GetSettings failed")
                Return ConnectResultEnum.OnAirMyriadConnectFail

            End Try

            'GET CURRENT USER
            Try
                ___BRDebug.Append("Connected: Retrieving Current User", DebugMode.Connections, DebugIndent.None)

                Dim getSettings = Await _HubProxy.Invoke(Of ObjectResult(Of MyriadUser))("GetCurrentUser")

                CurrentUser = getSettings.Result

            Catch ex As Exception
                ReportError(My.Resources.PlayoutStringResources.GettingCurrentUserFromMyriadPlayoutText,
                            ex,
                            silentMode, False)
                Dim dummy = DisconnectAsync()
                ___BRDebug.ExitMethod2(DebugMode.Connections, "Get Current User failed")
                Return ConnectResultEnum.OnAirMyriadConnectFail
            End Try

            If Not (ConnectingViaRESProxy) AndAlso _RemoteSettings.MultiStationMode Then
                Try
                    Dim selectResult As BooleanResult = Nothing
                    If _MultiStationId >= 0 Then
                        selectResult = Await _HubProxy.Invoke(Of BooleanResult)("StationSelect", _MultiStationId)
                    ElseIf _SplitExternalReference > "" Then
                        selectResult = Await _HubProxy.Invoke(Of BooleanResult)("StationSelectBySplitExternalReference", _SplitExternalReference)
                    End If

                    If Not selectResult Is Nothing AndAlso selectResult.Result = False Then
                        ReportError(My.Resources.PlayoutStringResources.SelectingCorrectStationFromMyriadText,
                                    selectResult.FailOrExceptionMessage,
                                    silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "StationSelect Failed")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If
                Catch ex As Exception
                    ReportError(My.Resources.PlayoutStringResources.SelectingCorrectStationFromMyriadText,
                                ex,
                                silentMode, False)
                    Dim dummy = DisconnectAsync()
                    ___BRDebug.ExitMethod2(DebugMode.Connections, "Database Get Info Failed")
                    Return ConnectResultEnum.OnAirMyriadConnectFail
                End Try
            End If

            Try
                Dim r = Await _HubProxy.Invoke(Of ObjectResult(Of DatabaseDescription))("DatabaseGetDescription")
                If Not (r Is Nothing) Then
                    If Not (r.Result Is Nothing) Then
                        RemoteDatabaseInformation = r.Result
                    Else
                        ReportError(My.Resources.PlayoutStringResources.ReadingDatabaseInformationFromMyriadText,
                                    r.ExceptionMessage,
                                    silentMode)
                    End If
                End If

                'Database Get Settings
                Dim getSettings = Await _HubProxy.Invoke(Of ObjectResult(Of DatabaseSettings))("DatabaseGetSettings")
                If Not (getSettings Is Nothing) Then
                    If Not (getSettings.Result Is Nothing) Then
                        MyriadDatabaseSettings = getSettings.Result
                    Else
                        ReportError(My.Resources.PlayoutStringResources.ReadingDatabaseSettingsFromMyriadText,
                                    getSettings.ExceptionMessage,
                                    silentMode)
                    End If
                End If

            Catch ex As Exception
                ReportError(My.Resources.PlayoutStringResources.ReadingDatabaseInformationFromMyriadText,
                            ex,
                            silentMode, False)
                Dim dummy = DisconnectAsync()
                ___BRDebug.ExitMethod2(DebugMode.Connections, "Database Get Info Failed")
                Return ConnectResultEnum.OnAirMyriadConnectFail
            End Try

            'Station Open Stations
            Dim stations As List(Of StationInfo) = Nothing
            Try
                Dim r = Await _HubProxy.Invoke(Of ObjectResult(Of List(Of StationInfo)))("StationGetOpenStations")
                If Not (r Is Nothing) Then
                    stations = r.Result
                End If
            Catch ex As Exception
                ReportError(My.Resources.PlayoutStringResources.ReadingStationInformationFromMyriadText, ex, silentMode, False)
                Dim dummy = DisconnectAsync()
                ___BRDebug.ExitMethod2(DebugMode.Connections, "Station Get Open Stations Failed")
                Return ConnectResultEnum.OnAirMyriadConnectFail
            End Try

            If Not (stations Is Nothing OrElse stations.Count <= 0) Then

                Try
                    Dim r As ObjectResult(Of StationInfo) = Await _HubProxy.Invoke(Of ObjectResult(Of StationInfo))("StationGetSelectedInformation")
                    If Not (r Is Nothing) Then
                        If Not (r.Result Is Nothing) Then
                            RemoteStationInformation = r.Result
                        Else
                            ReportError(My.Resources.PlayoutStringResources.ReadingStationInformationFromMyriadText, r.ExceptionMessage, silentMode)
                        End If
                    End If
                    Dim settingsPagedDeviceHasMediaEngine As Boolean = False
                    Try
                        Dim enablerResult = Await _HubProxy.Invoke(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.Stations.StationEnablerCodeInfo))("StationGetSelectedEnablerCodeInfo")
                        If enablerResult IsNot Nothing Then
                            If Not enablerResult.Result Is Nothing Then
                                RemoteStationEnablerCodeInformation = enablerResult.Result

                                Select Case _ApplicationType
                                    Case ClientApplicationTypeEnum.Playout, ClientApplicationTypeEnum.SecondaryPlayout
                                        If RemoteStationEnablerCodeInformation?.PlayoutRemotePro Then
                                            'use the remote audio in this case
                                            settingsPagedDeviceHasMediaEngine = True
                                            If Not Await MediaEngineRemote.SetupMediaPlayersAsync(False, silentMode) Then
                                                ConnectionState = ConnectionStateEnum.Broken 'need to set this, otherwise, it won't disconnect properly AND won't pick up on other station changes
                                                Return ConnectResultEnum.SetAudioMediaEngineFail
                                            End If
                                        End If
                                    Case ClientApplicationTypeEnum.Anywhere, ClientApplicationTypeEnum.AnywhereServer
                                        If RemoteStationEnablerCodeInformation?.AnywherePro OrElse RemoteStationEnablerCodeInformation?.AnywherePlus Then
                                            'use the remote audio in this case
                                            settingsPagedDeviceHasMediaEngine = True
                                            If Not Await MediaEngineRemote.SetupMediaPlayersAsync(False, silentMode) Then
                                                ConnectionState = ConnectionStateEnum.Broken 'need to set this, otherwise, it won't disconnect properly AND won't pick up on other station changes
                                                Return ConnectResultEnum.SetAudioMediaEngineFail
                                            End If
                                        End If
                                End Select

                            Else
                                If enablerResult.FailOrExceptionMessage > "" Then
                                    ReportError("reading the Station Enabler Code from Myriad", enablerResult.FailOrExceptionMessage, True)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ReportError("reading the Station Enabler Code from Myriad", ex, silentMode, False)
                        Dim dummy = DisconnectAsync()
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "Station Get Enabler Code Failed")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End Try
                    'two types of connection - via proxy, or via controller over Myriad server. Noe - if connecting via proxy, we are after a remote editing session. If the enabler code isn't correct, let's stop here
                    If ConnectingViaRESProxy And Not settingsPagedDeviceHasMediaEngine Then
                        ReportError(My.Resources.PlayoutStringResources.ConnectingToOnairMyriadPlayoutText, My.Resources.PlayoutStringResources.ThisStationDoesNotHaveCorrectEnablerCodeToEnableRemoteConnectionsViaRemoteEditServerText, silentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Connections, "Enabler code doesn't exist/allow this type of connection")
                        Return ConnectResultEnum.OnAirMyriadConnectFail
                    End If

                    Dim currentTypeNameHandling As TypeNameHandling = (Me._HubProxy.JsonSerializer.TypeNameHandling)
                    Me._HubProxy.JsonSerializer.TypeNameHandling = TypeNameHandling.Auto
                    Dim r2 As ObjectResult(Of StationSettings) = Await _HubProxy.Invoke(Of ObjectResult(Of StationSettings))("StationGetSelectedSettings")
                    Me._HubProxy.JsonSerializer.TypeNameHandling = currentTypeNameHandling
                    If Not (r2 Is Nothing) Then
                        If Not (r2.Result Is Nothing) Then
                            MyriadStationSettings = r2.Result
                        Else
                            ReportError(My.Resources.PlayoutStringResources.ReadingStationSettingsFromMyriadText, r2.ExceptionMessage, silentMode)
                        End If
                    End If

                Catch ex As Exception
                    ReportError(My.Resources.PlayoutStringResources.ReadingStationInformationFromMyriadText, ex, silentMode, False)
                    Dim dummy = DisconnectAsync()
                    ___BRDebug.ExitMethod2(DebugMode.Connections, "Station Get Info Failed")
                    Return ConnectResultEnum.OnAirMyriadConnectFail
                End Try

                'Qae State
                Try
                    Dim r = Await _HubProxy.Invoke(Of ObjectResult(Of QaeState))("QaeGetState")
                    If Not (r Is Nothing) Then
                        QaeState = r.Result
                        Dim m = r.Result
                    End If
                Catch ex1 As Exception
                End Try

                Await GetOnAirControlStatusAsync()

            End If

            'SmartInfo Current
            ___BRDebug.Append("Connected: Getting any SmartInfo", DebugMode.Connections, DebugIndent.None)
            Try
                Dim taskList As New List(Of Task)
                Dim tskSmartInfoItem = _HubProxy.Invoke(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.SmartInfo.SmartInfoItem))("SmartInfoGetCurrentItem")
                taskList.Add(tskSmartInfoItem)

                Dim tskWeatherInfoItem = _HubProxy.Invoke(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.SmartInfo.Weather.WeatherReport))("SmartInfoGetCurrentWeather")
                taskList.Add(tskWeatherInfoItem)

                Dim tskTrafficInfoItem = _HubProxy.Invoke(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic.TrafficReport))("SmartInfoGetCurrentTraffic")
                taskList.Add(tskTrafficInfoItem)

                Dim tskCustomTab1Report As Task(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom.CustomTabReport)) = Nothing
                If RemoteApplicationVersion?.AssemblyVersion > New Version(6, 7, 25001) Then
                    tskCustomTab1Report = _HubProxy.Invoke(Of ObjectResult(Of GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom.CustomTabReport))("SmartInfoGetCurrentCustomReport", 1)

                    taskList.Add(tskCustomTab1Report)
                End If

                Await Task.WhenAll(taskList)

                If tskSmartInfoItem.IsCompleted Then
                    If Not (tskSmartInfoItem?.Result Is Nothing) Then
                        SmartInfo = tskSmartInfoItem.Result.Result
                    Else
                        ReportError("reading the Smart Information from Myriad", tskSmartInfoItem.Result?.FailOrExceptionMessage, True)
                    End If
                End If

                If tskWeatherInfoItem.IsCompleted Then
                    If Not (tskWeatherInfoItem.Result Is Nothing) Then
                        SmartInfoWeatherReport = tskWeatherInfoItem.Result.Result
                    Else
                        ReportError("reading the Smart Weather from Myriad", tskWeatherInfoItem.Result?.FailOrExceptionMessage, True)
                    End If
                End If

                If tskTrafficInfoItem.IsCompleted Then
                    If Not (tskTrafficInfoItem.Result Is Nothing) Then
                        SmartInfoTrafficReport = tskTrafficInfoItem.Result.Result
                    Else
                        ReportError("reading the Smart Traffic from Myriad", tskTrafficInfoItem.Result?.FailOrExceptionMessage, True)
                    End If
                End If

                If Not tskCustomTab1Report Is Nothing AndAlso tskCustomTab1Report.IsCompleted Then
                    If Not (tskCustomTab1Report.Result Is Nothing) Then
                        SmartInfoCustomTab1Report = tskCustomTab1Report.Result.Result
                    Else
                        ReportError("reading the Custom Report from Myriad", tskCustomTab1Report.Result?.FailOrExceptionMessage, True)
                    End If
                End If

            Catch ex As Exception
                'no big deal if this fails
                ReportError(My.Resources.PlayoutStringResources.ReadingSmartInformationFromMyriadText, ex, silentMode, False)
            End Try

            ___BRDebug.ExitMethod2(DebugMode.Connections, "")
            Return ConnectResultEnum.Ok
        End Function

#End Region

    End Class

End Namespace
