Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

''' <summary>
''' Runs the chosen processing over each of the given media items: the import options put the
''' item's audio through the database's import again (into the media store, in its format, with
''' its processing and, when chosen, an automatic extro); then its waveform and its information
''' are written as chosen.
''' </summary>
Public Class MediaProcessingWindow

    Private ReadOnly _Params As MassMediaProcessingParams
    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Sub New(params As MassMediaProcessingParams, myriadDatabase As MyriadDatabase)
        InitializeComponent()
        _Params = params
        _MyriadDatabase = myriadDatabase
        DataContext = params
    End Sub

    Public Overloads Shared Sub Show(owner As Window, params As MassMediaProcessingParams, myriadDatabase As MyriadDatabase)
        Dim w As New MediaProcessingWindow(params, myriadDatabase) With {.Owner = owner}
        w.ShowDialog()
    End Sub

    Private Async Sub StartButton_Click(sender As Object, e As RoutedEventArgs) Handles StartButton.Click
        Dim progress As New ProgressClass(PlayoutStringResources.ProcessingMediaEllipsisText) With {.ShowCancel = True}
        Dim progressWindow As New ProgressBarWindow(progress) With {.Owner = Me}
        Dim processedCount As Integer
        IsEnabled = False
        Try
            progress.SetStarted()
            progressWindow.Show()
            For index As Integer = 0 To _Params.Items.Count - 1
                If progress.Cancel Then Exit For
                progress.CurrentActionCaption = String.Format(PlayoutStringResources.ProcessingAction0Of12CompleteEllipsisText, index + 1, _Params.Items.Count, $"{CInt(index / _Params.Items.Count * 100)}%")
                If Await ProcessItemAsync(_Params.Items(index).MediaId) Then processedCount += 1
                progress.CurrentActionProgress = (index + 1) / _Params.Items.Count * 100
            Next
        Catch ex As Exception
            ReportError(PlayoutStringResources.PerformProcessingOnMediaItemsText, ex, False)
            Exit Sub
        Finally
            progress.SetFinished()
            progressWindow.Close()
            IsEnabled = True
        End Try
        MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsHaveBeenUpdatedText, processedCount), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        DialogResult = True
    End Sub

    Private Async Function ProcessItemAsync(mediaId As Integer) As Task(Of Boolean)
        Dim item = _MyriadDatabase.Media.ReadEntireItem(mediaId, True)
        If item Is Nothing OrElse String.IsNullOrWhiteSpace(item.MediaLocation) OrElse Not File.Exists(item.MediaLocation) Then Return False
        With _Params
            If .ImportExternalMedia OrElse .NormaliseMedia OrElse .ConvertAudioFormat OrElse .AutoExtro Then
                ' The import takes its file away, so it is given a copy of the item's audio.
                Dim copyFile As String = GetTempFilename(Path.GetExtension(item.MediaLocation).TrimStart("."c))
                File.Copy(item.MediaLocation, copyFile, True)
                Dim flags = MyriadMedia.ImportMediaFileParams.ImportFlags.DeleteOriginal
                If .AutoExtro Then flags = flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.ForceAutoExtro
                Dim result = Await _MyriadDatabase.Media.ImportMediaFileAsync(mediaId, copyFile, New MyriadMedia.ImportMediaFileParams(flags), True)
                If Not result.Success Then Return False
                item = If(_MyriadDatabase.Media.ReadEntireItem(mediaId, True), item)
            End If
            If .GeneratePeakFiles AndAlso _MyriadDatabase.Media.CreatePeakFile(item, Nothing, True, True) Is Nothing Then Return False
            If .WriteMetadataToFile AndAlso Not item.WriteToFile(item.MediaLocation, True) Then Return False
        End With
        Return True
    End Function

End Class
