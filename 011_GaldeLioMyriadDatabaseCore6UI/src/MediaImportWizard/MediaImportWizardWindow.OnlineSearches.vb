' Adds tracks from online sources to the import wizard by turning user choices into prefixed id
' strings and passing them to the shared importer's AddFilesAsync. Typed ILM ids are normalised
' and pattern-checked before import, while the ILM and Promo Only search windows return selected
' items that are mapped to ids. Each routine is an Async Sub, so it cannot be awaited and its
' import finishes after control returns to the UI.
Imports System.Windows.Controls.Primitives

Imports GaldeLio.Common6.My.Resources
Imports GaldeLio.Common6.UI
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadDatabaseCore6.DirectorySelectWindow
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI.Common
Imports GaldeLio.Publishing6.UI.Dropbox
Imports WaitCursor = GaldeLio.Common6.WaitCursor

Namespace MediaImportWizard
Partial Public Class MediaImportWizardWindow
    Inherits Window

#Region "Navigation and UI control..."

#Region "Import page"

    Private Async Sub AddFromIlmByIdAsync()
        Dim ilmNumber As String = ""
        If Not GoodInputbox.Show(Me, DatabaseResources.EnterIlmAlbumTrackIdNumbersSeparatedBySpaceOrHyphenEGAlbumidTracknumberEG123451Text, ilmNumber, "", DatabaseResources.ImportFromIlmText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.LettersNumbersHyphensUnderscores)) OrElse String.IsNullOrWhiteSpace(ilmNumber) Then
            Return
        End If

        ' Each run of whitespace becomes one hyphen, so "12345 1" becomes "12345-1" and then
        ' "ILM:12345-1".
        ilmNumber = System.Text.RegularExpressions.Regex.Replace(ilmNumber, "\s+", "-")
        ' The prefix is added only when missing, so input typed with or without "ILM:" reaches the
        ' same pattern check.
        If Not ilmNumber.StartsWith("ILM:", StringComparison.InvariantCulture) Then
            ilmNumber = "ILM:" & ilmNumber
        End If

        If Not DbCoreMethods.IsIlmPattern(ilmNumber) Then
            MessageBox.Show(DatabaseResources.YouMustEnterIdInFormatAlbumidTracknumberForExample123451MeaningTrack1OnAlbum12345Text, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' The wait cursor and IsBusy cover only the await on the importer.
        Using New WaitCursor(Me)
            Me.IsBusy = True

            Dim testResult = Await ViewModel.Importer.AddFilesAsync({ilmNumber}, False)

            Me.IsBusy = False
        End Using

    End Sub

    Private Async Sub SearchIlmAsync()
        Dim searchIlmWindow As New ILikeMusic.SearchILikeMusicWindow(_MyriadDatabase, _MediaEngine) With {.Owner = Me}

        ' A False dialog result ends here without importing anything.
        If Not searchIlmWindow.ShowDialog() Then Exit Sub

        Dim selectedItems As List(Of AssetsResultDto) = searchIlmWindow.SelectedItems
        Dim ilmNumbers As List(Of String) = selectedItems.Select(Function(f) "ILM:" & f.IlmId).ToList
        Dim testResult = Await ViewModel.Importer.AddFilesAsync(ilmNumbers, False)

    End Sub

    Private Async Sub SearchPromoOnlyAsync()

        ' The cursor is disposed by hand on both paths so it is gone before the modal search
        ' dialog opens.
        Dim busyCursor As New WaitCursor(Me)
        Dim searchPromoWindow As New PromoOnly.SearchPromoOnlyWindow(_MyriadDatabase, _MediaEngine) With {.Owner = Me}

        Dim testResult = Await searchPromoWindow.InitialiseAsync
        If Not CommonMethods.IsSuccess(testResult) Then
            busyCursor.Dispose()
            Exit Sub
        End If
        busyCursor.Dispose()
        busyCursor = Nothing

        Dim searchResult = searchPromoWindow.ShowDialog
        If Not searchResult Then Exit Sub

        Dim selectedItems As List(Of Global.GaldeLio.MyriadDatabaseCore6.PromoOnly.TrackListingBase) = searchPromoWindow.SelectedItems
        ' The "POOL:" prefix parallels "ILM:", letting the importer receive online ids in place of
        ' file paths.
        Dim promoNumbers As List(Of String) = selectedItems.Select(Function(f) "POOL:" & f.TrackId).ToList
        Dim importResult = Await ViewModel.Importer.AddFilesAsync(promoNumbers, False)
    End Sub


#End Region

#End Region

End Class
End Namespace
