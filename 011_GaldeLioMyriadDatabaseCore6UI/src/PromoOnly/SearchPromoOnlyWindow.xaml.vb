Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Pool = GaldeLio.MyriadDatabaseCore6.PromoOnly

Namespace PromoOnly
''' <summary>
''' Dialog that lists the latest Promo Only tracks, searches the catalogue, and returns the tracks
''' chosen on OK in SelectedItems.
''' </summary>
Public Class SearchPromoOnlyWindow

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _MediaEngine As MediaEngine

    Public Property SelectedItems As List(Of Pool.TrackListingBase)

    Public Sub New(database As MyriadDatabase, mediaEngine As MediaEngine)
        InitializeComponent()
        _MyriadDatabase = database
        _MediaEngine = mediaEngine
    End Sub

    ''' <summary>
    ''' Signs in with the database's Promo Only credentials and shows the latest tracks. A failure
    ''' is shown to the user and returned.
    ''' </summary>
    Public Async Function InitialiseAsync() As Task(Of BooleanResult)
        Dim result = Await _MyriadDatabase.Media.RequestPoolLatestTracksByDatePagedAsync(Nothing, 1, Nothing, CancellationToken.None)
        If result.FailOrExceptionMessage > "" Then
            MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Return New BooleanResult(False, result.FailOrExceptionMessage)
        End If
        SearchResultsGrid.ItemsSource = If(result.Result, New List(Of Pool.TrackDay)).Where(Function(d) d.Tracks IsNot Nothing).SelectMany(Function(d) d.Tracks).ToList
        Return BooleanResult.TrueResult
    End Function

    Private Async Sub SearchButton_Click(sender As Object, e As RoutedEventArgs) Handles SearchButton.Click
        If String.IsNullOrWhiteSpace(SearchTextBox.Text) Then Return
        SearchButton.IsEnabled = False
        Try
            Using cursor As New WaitCursor(Me)
                Dim result = Await _MyriadDatabase.Media.RequestPoolQuickSearchAsync(SearchTextBox.Text, New MyriadMedia.PoolSearchParams, CancellationToken.None)
                If result.FailOrExceptionMessage > "" Then
                    cursor.DisableCursorOverride = True
                    MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                Else
                    SearchResultsGrid.ItemsSource = If(result.Result?.TitleResults, New List(Of Pool.TrackListing))
                End If
            End Using
        Finally
            SearchButton.IsEnabled = True
        End Try
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim list = SearchResultsGrid.SelectedItems.OfType(Of Pool.TrackListingBase).Where(Function(t) t.TrackId.HasValue).ToList
        If list.Count = 0 Then
            MessageBox.Show(My.Resources.DatabaseResources.YouNeedToSelectItemsYouWantToDownloadImportText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        ' Set before DialogResult, which closes the dialog, so the caller can read it afterwards.
        SelectedItems = list
        DialogResult = True
    End Sub

End Class
End Namespace
