' A WPF user control shows the autoplayer schedule as a list and binds its commands and item
' templates to the AutoPlayerViewModel assigned through ViewModel. Clicking an item border makes
' that item the only selected one and refreshes the commands' CanExecute state. Double-clicking
' runs the edit command when it is allowed. Editing opens a properties dialog on a clone of the
' item and, if confirmed, moves the real item to the chosen start offset. The jump and
' media-browser commands only raise events, so a hosting view must handle them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer
Imports System.Windows.Media.Animation

Partial Public Class APListedView
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region " Events "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region " Public properties "

    Public Event RequestJumpToItem(sender As Object, e As AutoPlayerItemEventArgs)

    Public Event RequestSelectItemInMediaBrowser(sender As Object, e As AutoPlayerItemEventArgs)

    Private _dayWidth As Double

#End Region

#Region " Private properties "

#Region " ViewModel "
    Private _ViewModel As AutoPlayerViewModel
    Public Property ViewModel As AutoPlayerViewModel
        Get
            Return _ViewModel
        End Get
        Set(value As AutoPlayerViewModel)
            ' The assignment and notification also happen when both the old and new values are
            ' Nothing, because only a non-Nothing old value is compared.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property
#End Region

#Region " DeleteItemCommand "
    ''' <summary>
    ''' Prism does not re-query CanDeleteSelectedItem by itself, so ItemBorder_PreviewMouseDown
    ''' raises CanExecuteChanged after each selection change.
    ''' </summary>
    Private _DeleteItemCommand As New Prism.Commands.DelegateCommand(AddressOf DeleteSelectedItem, AddressOf CanDeleteSelectedItem)
    Public ReadOnly Property DeleteItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Deletion needs a scheduled item (one with a StartTime) whose group is not the group now
    ''' playing. When the engine has no current item, the right side is Nothing and the comparison
    ''' only fails for an item that has no group.
    ''' </summary>
    Private Function CanDeleteSelectedItem() As Boolean
        If ViewModel?.SelectedItemViewModel?.Item?.StartTime IsNot Nothing Then
            Return Not Object.ReferenceEquals(ViewModel.SelectedItemViewModel.Item.ItemGroup, ViewModel.Context.AutoPlayerEngine.CurrentItem?.ItemGroup)
        End If
        Return False
    End Function

    Private Sub DeleteSelectedItem()
        If ViewModel.SelectedItemViewModel?.Item IsNot Nothing Then
            ' Nothing is removed unless the user confirms. The prompt shows the selected item's
            ' title.
            If MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.AreYouSureYouWantToDeleteValueQuestionText, ViewModel.SelectedItemViewModel.Title), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                ViewModel.Context.ScheduleItems.RemoveItem(ViewModel.SelectedItemViewModel.Item)
            End If
        End If
    End Sub
#End Region

#Region " EditItemCommand "
    Private _EditItemCommand As New Prism.Commands.DelegateCommand(AddressOf EditSelectedItemAsync, AddressOf CanEditSelectedItem)
    Public ReadOnly Property EditItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _EditItemCommand
        End Get
    End Property

    Private Function CanEditSelectedItem() As Boolean
        If ViewModel?.SelectedItemViewModel?.Item?.StartTime IsNot Nothing Then
            ' The rules are the same as for deleting, plus the item must be first in its group
            ' (IndexInGroup = 0).
            Return ViewModel.SelectedItemViewModel.Item.StartTime.IndexInGroup = 0 AndAlso Not Object.ReferenceEquals(ViewModel.SelectedItemViewModel.Item.ItemGroup, ViewModel.Context.AutoPlayerEngine.CurrentItem?.ItemGroup)
        End If
        Return False
    End Function

#End Region

#Region " GoToItemInWeekViewCommand "
    Private _GoToItemInWeekViewCommand As New Prism.Commands.DelegateCommand(AddressOf GoToItemInWeekView)
    Public ReadOnly Property GoToItemInWeekViewCommand As Prism.Commands.DelegateCommand
        Get
            Return _GoToItemInWeekViewCommand
        End Get
    End Property

    Private Sub GoToItemInWeekView()
        ' The selected item is wrapped in a one-element list because the event args take a list of
        ' items.
        RaiseEvent RequestJumpToItem(Me, New AutoPlayerItemEventArgs(New List(Of AutoPlayerItem)({ViewModel.SelectedItemViewModel.Item})))
    End Sub
#End Region

#Region " SelectItemInMediaBrowserCommand "
    Private _SelectItemInMediaBrowserCommand As New Prism.Commands.DelegateCommand(AddressOf SelectItemInMediaBrowser, AddressOf CanSelectItemInMediaBrowser)
    Public ReadOnly Property SelectItemInMediaBrowserCommand As Prism.Commands.DelegateCommand
        Get
            Return _SelectItemInMediaBrowserCommand
        End Get
    End Property

    Private Function CanSelectItemInMediaBrowser() As Boolean
        ' If any link in the chain is Nothing, the nullable comparison gives Nothing and If falls
        ' back to False. Only Structured items enable the command.
        Return If(ViewModel?.SelectedItemViewModel?.Item?.Type = AutoPlayerItem.ItemTypeEnum.Structured, False)
    End Function

    Private Sub SelectItemInMediaBrowser()
        RaiseEvent RequestSelectItemInMediaBrowser(Me, New AutoPlayerItemEventArgs(New List(Of AutoPlayerItem)({ViewModel.SelectedItemViewModel.Item})))
    End Sub
#End Region

#End Region

#Region " Control based event handlers "

    ''' <summary>
    ''' The event is marked handled only when the selection changes. A press on an already-selected
    ''' item keeps routing, so a double-click can still reach ItemsControl_MouseDoubleClick.
    ''' </summary>
    Private Sub ItemBorder_PreviewMouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim Border As Border = TryCast(sender, Border)
        If Border IsNot Nothing Then
            Dim AutoPlayerItemViewModel As AutoPlayerItemViewModel = TryCast(Border.DataContext, AutoPlayerItemViewModel)
            If AutoPlayerItemViewModel IsNot Nothing Then
                If Not AutoPlayerItemViewModel.IsSelected Then
                    ' The selection flag is cleared on every listed item first, so at most one
                    ' item stays selected.
                    For Each vm As AutoPlayerItemViewModel In ViewModel.ItemViewModels
                        vm.Item.IsSelected = False
                    Next
                    AutoPlayerItemViewModel.Item.IsSelected = True
                    ViewModel.SelectedItemViewModel = AutoPlayerItemViewModel
                    _DeleteItemCommand.RaiseCanExecuteChanged()
                    _EditItemCommand.RaiseCanExecuteChanged()
                    _SelectItemInMediaBrowserCommand.RaiseCanExecuteChanged()
                    e.Handled = True
                End If
            End If
        End If
    End Sub

#End Region

#Region " Loading event handler "


    Private Sub APListedView_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        'Set current language
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

#End Region

    Private Sub ItemsControl_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

        Dim SelectedItem As AutoPlayerItem = Nothing
        ' Exit For only leaves the inner loop, so later groups are still scanned. The found item
        ' only decides whether the edit runs; the edit itself uses SelectedItemViewModel.
        For Each Group As AutoPlayerItemGroup In ViewModel.Context.ScheduleItems.Groups
            For Each Item As AutoPlayerItem In Group.Items
                If Item.IsSelected Then
                    SelectedItem = Item
                    Exit For
                End If
            Next
        Next

        If SelectedItem IsNot Nothing Then
            If EditItemCommand.CanExecute() Then
                EditItemCommand.Execute()
            End If
        End If

    End Sub

    Public Async Sub EditSelectedItemAsync()
        ' The dialog edits a clone, so cancelling leaves the scheduled item untouched.
        Dim APItemPropertiesWindow As New APItemPropertiesWindow(ViewModel.Context)
        APItemPropertiesWindow.Owner = HelperWpf.FindParent(Of Window)(Me)
        APItemPropertiesWindow.Item = ViewModel.SelectedItemViewModel?.Item.Clone()
        HelperWpf.CenterOverElement(APItemPropertiesWindow, Me)
        ' ShowDialog returns a nullable Boolean. Only True passes the check below, while False and
        ' Nothing both skip the move.
        Dim Result = APItemPropertiesWindow.ShowDialog()

        If Result = True Then
            ' The original item, not the clone, is moved, with its current group as the source.
            Dim AutoPlayerItemInfo As New AutoPlayerInsertItemInfo With {.Action = AutoPlayerInsertItemInfo.DragActionEnum.Move,
              .APItem = ViewModel.SelectedItemViewModel.Item,
              .SourceGroup = ViewModel.SelectedItemViewModel.Item.ItemGroup}
            ' The offset comes from the position of the chosen day in Days plus the hour and
            ' minute. For example, day index 2 at 14:30 gives 2*86400 + 14*3600 + 30*60 = 225000
            ' seconds, which is 2.14:30:00.
            Dim SelectedDayOffset = TimeSpan.FromSeconds(APItemPropertiesWindow.Days.IndexOf(APItemPropertiesWindow.SelectedDay) * 86400 + APItemPropertiesWindow.SelectedHour * 3600 + APItemPropertiesWindow.SelectedMinute * 60)
            AutoPlayerItemInfo.StartTime = SelectedDayOffset
            Try
                ' Any exception thrown by the move is shown to the user instead of escaping this
                ' Async Sub.
                Await ViewModel.Context.ScheduleItems.MoveItemAsync(AutoPlayerItemInfo)
            Catch ex As Exception
                MessageBox.Show(ex.Message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try
        End If
    End Sub

End Class
