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

End Class
