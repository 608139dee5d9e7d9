Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

''' <summary>
''' Copies the chosen information of the selected media items from a Myriad v4/SE database.
''' </summary>
Public Class ImportInfoFromPlayout4Window

    Private ReadOnly _Import As ImportPlayout4Info

    Public Sub New(items As List(Of MediaItemViewModel), myriadDatabase As MyriadDatabase, stationId As Integer)
        InitializeComponent()
        _Import = New ImportPlayout4Info(items.Select(Function(x) x.MediaId).ToList(), myriadDatabase, stationId, False)
    End Sub

    Public Function InitialiseAsync() As Task
        DataContext = _Import.Params
        Return Task.CompletedTask
    End Function

    Private Async Sub ImportButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportButton.Click
        Dim database = _Import.MyriadDatabase
        Dim sourceName = SelectDatabaseWindow.Show(Me, database.FileLocations.SqlConnectionSettings.ConnectionString,
                                                   DatabaseDescription.DatabaseTypeEnum.StationDB4, Title, New SelectDatabaseParams With {.AllowEditing = False})
        If String.IsNullOrWhiteSpace(sourceName) Then Exit Sub

        Dim progress As New ProgressClass With {.ShowCancel = True}
        Dim progressWindow As New ProgressBarWindow(progress) With {.Owner = Me}
        Dim changedCount As Integer
        IsEnabled = False
        Try
            Dim source As DatabaseDescription
            Using connection = Await database.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(sourceName, False)
                source = (Await Databases.ReadDatabaseDescriptionsAsync(connection, Nothing, False))?.FirstOrDefault()
            End Using
            If source Is Nothing Then Exit Sub
            _Import.Progress = progress
            progress.SetStarted()
            progressWindow.Show()
            changedCount = Await _Import.RunImportAsync(source)
        Catch ex As Exception
            ReportError(Title, ex, False)
            Exit Sub
        Finally
            progress.SetFinished()
            progressWindow.Close()
            IsEnabled = True
        End Try
        If _Import.Failed Then Exit Sub
        MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsHaveBeenUpdatedText, changedCount), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        DialogResult = True
    End Sub

End Class
