Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

''' <summary>
''' Changes the chosen details of several media items at once, for the attributes of one station.
''' </summary>
Public Class MediaMassChangerWindow

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _Params As MassChangeMediaParams

    Public Sub New(items As List(Of MediaItemViewModel), myriadDatabase As MyriadDatabase, stationId As Integer)
        InitializeComponent()
        _MyriadDatabase = myriadDatabase
        _Params = New MassChangeMediaParams(items.Select(Function(x) x.MediaId)) With {
            .StationId = stationId,
            .AttributesStationId = myriadDatabase.GetStationAttributesId(stationId),
            .ItemType = items.Select(Function(x) x.ItemType).FirstOrDefault()}
        ItemTypeComboBox.ItemsSource = [Enum].GetValues(GetType(MediaItemTypes)).Cast(Of MediaItemTypes).Where(Function(t) t > 0).Distinct().Select(Function(t) New EnumComboItem(t)).ToList()
    End Sub

    ''' <summary>
    ''' Reads the station's attributes that the category, type, gender and era lists offer.
    ''' </summary>
    Public Async Function InitialiseAsync() As Task
        _Params.AllStationAttributes = Await _MyriadDatabase.ReadStationAttributesAsync(_Params.AttributesStationId)
        DataContext = _Params
    End Function

    Private Async Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        Dim progress As New ProgressClass With {.ShowCancel = True, .CancellationTokenSource = New CancellationTokenSource}
        Dim progressWindow As New ProgressBarWindow(progress) With {.Owner = Me}
        Dim changedCount As Integer
        IsEnabled = False
        Try
            progress.SetStarted()
            progressWindow.Show()
            changedCount = Await _MyriadDatabase.Media.MassChangeMediaAsync(_Params.AttributesStationId, _Params, False, progress, progress.CancellationTokenSource.Token)
        Catch ex As Exception
            ReportError(PlayoutStringResources.MassChangeText, ex, False)
            Exit Sub
        Finally
            progress.SetFinished()
            progressWindow.Close()
            IsEnabled = True
        End Try
        MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsWereUpdatedText, changedCount), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        DialogResult = True
    End Sub

End Class
