Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' The program's open stations: which one is first, adding and removing one (each main window is
''' told), and the station opened after login.
''' </summary>
Partial Public Class Application

    ''' <summary>The id of the first open station, or -1 when none is open.</summary>
    Friend Function GetFirstActiveStationId() As Integer
        If ActiveStations.Count = 0 Then Return -1
        Return ActiveStations.Keys.First
    End Function

    Friend Sub AddActiveStation(activeStation As ActiveStationInfo)
        ActiveStations(activeStation.StationInfo.StationId) = activeStation
        AllMainWindows.OfType(Of IMainWindow).ToList.ForEach(Sub(w) w.ProcessStationOpened(activeStation))
        NotifyPropertyChanged(NameOf(ActiveStations))
    End Sub

    Friend Sub RemoveActiveStation(stationId As Integer)
        Dim closingStation As ActiveStationInfo = Nothing
        If Not ActiveStations.TryGetValue(stationId, closingStation) Then Return
        Dim windows = AllMainWindows.OfType(Of IMainWindow).ToList
        windows.ForEach(Sub(w) w.ProcessStationClosing(closingStation))
        ActiveStations.Remove(stationId)
        windows.ForEach(Sub(w) w.ProcessStationClosed(stationId))
        NotifyPropertyChanged(NameOf(ActiveStations))
    End Sub

    ''' <summary>
    ''' Opens the one station this program works on, unless one is open already: at startup the
    ''' station used last, else the only station, else the one the user picks. Returns False when no
    ''' station was opened.
    ''' </summary>
    Friend Async Function PromptOpenSingleStationAsync(reason As LoginReasonEnum, silentMode As Boolean) As Task(Of Boolean)
        AppMetrics.TrackEvent("PromptOpenStation", Common6.Metrics.GetPropertiesFromPairsArray("reason", reason.ToString), Nothing)
        If ActiveStations.Count > 0 Then Return True

        Dim stations As List(Of StationInfo) = MyriadDatabase.GetStationList("Name", True)
        Dim station As StationInfo = Nothing
        If reason = LoginReasonEnum.Startup Then station = stations.FirstOrDefault(Function(s) s.StationId = ScheduleSettings.LastStationId)
        If station Is Nothing AndAlso stations.Count = 1 Then station = stations(0)
        If station Is Nothing Then
            If silentMode OrElse stations.Count = 0 Then Return False
            Dim selectWindow As New SelectStationsWindow With {.Owner = MainWindow}
            If selectWindow.ShowDialog <> True Then Return False
            station = selectWindow.LBStations.Items.OfType(Of SelectedStationInfo).FirstOrDefault(Function(s) s.IsSelected)?.StationInfo
            If station Is Nothing Then Return False
        End If

        Return Await OpenStationAsync(station, Nothing, True)
    End Function

End Class
