''' <summary>
''' The station this window works on: set when a station opens, cleared when it closes.
''' </summary>
Partial Class MainWindow

    Public Property ActiveStation As ActiveStationInfo
        Get
            Return _ActiveStation
        End Get
        Private Set(value As ActiveStationInfo)
            If _ActiveStation IsNot value Then
                _ActiveStation = value
                NotifyPropertyChanged(NameOf(ActiveStation))
                NotifyPropertyChanged(NameOf(FirstActiveStation))
                NotifyPropertyChanged(NameOf(HasActiveStation))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the stations again into the fast station switcher.
    ''' </summary>
    Public Sub StationListView_RefreshStations() Implements IMainWindowBasic.StationListView_RefreshStations
        LoadDatabaseInfoAsync()
    End Sub

    Private Function ConvertStationInfoToViewModel(station As MyriadDatabaseCore6.StationInfo) As MyriadDatabaseCore6.StationInfoViewModel
        Return New MyriadDatabaseCore6.StationInfoViewModel(station)
    End Function

    ''' <summary>
    ''' The main menu is hidden while no one is logged in, and shown again at login.
    ''' </summary>
    Public Sub HideMainMenuHousing(hide As Boolean) Implements IMainWindowBasic.HideMainMenuHousing
        MainMenu.Visibility = If(hide, Visibility.Collapsed, Visibility.Visible)
    End Sub

    Public Sub RestoreMainMenuHousing(restore As Boolean) Implements IMainWindowBasic.RestoreMainMenuHousing
        If restore Then MainMenu.Visibility = Visibility.Visible
    End Sub

End Class
