Imports System.Windows
Imports System.Windows.Input

' The media browser's handling of NavigateToMediaCommand: the buttons under a media list's item
' take the browser to one of the list's items.
Partial Public Class MediaBrowserView

    Private ReadOnly _NavigateRandom As New Random
    Private _NavigateBound As Boolean

    Private Sub MediaBrowserView_Loaded_BindNavigate(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If _NavigateBound Then Return
        _NavigateBound = True
        CommandBindings.Add(New CommandBinding(MyriadDatabaseCommands.NavigateToMediaCommand, AddressOf NavigateToMedia_Executed, AddressOf NavigateToMedia_CanExecute))
    End Sub

    Private Shared Function GetListItem(e As RoutedEventArgs) As MediaItemViewModel
        Return TryCast(TryCast(e.OriginalSource, FrameworkElement)?.DataContext, MediaItemViewModel)
    End Function

    Private Sub NavigateToMedia_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Dim related = GetListItem(e)?.MediaItem?.RelatedMediaItems
        e.CanExecute = related IsNot Nothing AndAlso related.Count > 0 AndAlso ViewModel?.AllViewModelItems IsNot Nothing
    End Sub

    Private Sub NavigateToMedia_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim media = GetListItem(e)?.MediaItem
        If media?.RelatedMediaItems Is Nothing OrElse ViewModel?.AllViewModelItems Is Nothing Then Return
        Dim index = MyriadDatabaseCommandParameters.GetTargetIndex(CStr(e.Parameter), media.SelectedRelatedMediaItemIndex, media.RelatedMediaItems.Count, _NavigateRandom)
        If index < 0 Then Return
        ViewModel.AllViewModelItems.SelectedMediaId = media.RelatedMediaItems(index).MediaId
    End Sub

End Class
