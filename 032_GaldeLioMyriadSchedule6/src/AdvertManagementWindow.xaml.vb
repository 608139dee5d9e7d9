Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts

''' <summary>
''' Lists a station's adverts for the chosen date range, with their lines' dates and scheduling.
''' </summary>
Partial Public Class AdvertManagementWindow
    Inherits ViewTileWindow

    Private ReadOnly _Params As New ReadAdvertsParams

    Public Sub New(database As MyriadDatabase, stationId As Integer)
        InitializeComponent()
        MyriadDatabase = database
        Me.StationId = stationId
        DateSearchTypeComboBox.ItemsSource = [Enum].GetValues(GetType(AdvertLogDateTimeSelectionEnum))
        DataContext = _Params
    End Sub

    Protected Overrides Sub OnContentRendered(e As EventArgs)
        MyBase.OnContentRendered(e)
        RefreshAdvertsAsync()
    End Sub

    Private Sub RefreshButton_Click(sender As Object, e As RoutedEventArgs)
        RefreshAdvertsAsync()
    End Sub

    Private Async Sub RefreshAdvertsAsync()
        RefreshButton.IsEnabled = False
        Try
            AdvertsGrid.ItemsSource = Await MyriadDatabase.AdvertsStorage.ReadAdvertsDisplayAsync(StationId, _Params, New ProgressClass, False)
        Finally
            RefreshButton.IsEnabled = True
        End Try
    End Sub

End Class
