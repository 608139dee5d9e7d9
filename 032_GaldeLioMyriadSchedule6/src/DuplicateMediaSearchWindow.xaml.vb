Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' Searches the media library for items that share a title, title and artists, description or
''' external reference, and lists each group of duplicates.
''' </summary>
Partial Public Class DuplicateMediaSearchWindow
    Inherits ViewTileWindow

    Private ReadOnly _Params As New DuplicateMediaReportParams

    Public Sub New(database As MyriadDatabase, stationId As Integer)
        InitializeComponent()
        MyriadDatabase = database
        Me.StationId = stationId
        MatchTypeComboBox.ItemsSource = [Enum].GetValues(GetType(DuplicateMediaReportParams.MatchEnum))
        DataContext = _Params
    End Sub

    Private Async Sub SearchButton_Click(sender As Object, e As RoutedEventArgs)
        SearchButton.IsEnabled = False
        StatusTextBlock.Text = My.Resources.DatabaseResources.ReadingMediaItemsEllipsisText
        Try
            Dim results = Await New DuplicateMediaReport(MyriadDatabase, _Params).FindDuplicatesAsync()
            ResultsTreeView.ItemsSource = results
            StatusTextBlock.Text = results.Count.ToString
        Catch ex As Exception
            StatusTextBlock.Text = ex.Message
        Finally
            SearchButton.IsEnabled = True
        End Try
    End Sub

End Class
