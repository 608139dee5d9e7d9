Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class ManageMediaInfoWindow
    Inherits System.Windows.Window
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable, IViewTileEditable, System.Windows.Markup.IComponentConnector

#Region "TITLES"

#Region "METHODS"

    ''' <summary>
    '''     Clears the selected item title, reloads all item titles and selects the first visible one.
    ''' </summary>
    Private Async Function ReloadItemTitlesAsync() As Task

        'Clear the current selection.
        SelectedItemTitle = Nothing

        'Make sure all of the item titles were updated.
        If Await UpdateAllItemTitlesAsync() Then

            'Update the visible item titles and select the first one.
            Await UpdateVisibleItemTitlesAsync()
            ' If VisibleItemTitles is Nothing or empty, SelectedItemTitle stays Nothing, which
            ' matches the cleared selection left behind when updating all item titles fails.
            SelectedItemTitle = VisibleItemTitles?.FirstOrDefault()

        End If

    End Function

#End Region

#End Region

End Class
