' Hosts a category tree and a contacts grid bound to a ContactCollectionViewModel, and turns user
' actions on them into view-model calls, directory database reads and writes, and outgoing events.
' Selecting a category or entering search text sets the view model's selected category and runs
' its filter command with the search box text. Contact actions such as open, copy, delete,
' restore, vCard export and print first read the full contact from the database by the row's
' Reference. Open and copy hand that contact to listeners through events instead of showing it
' here. Drag and drop moves contacts between categories and re-parents categories, with permission
' checks when a drag starts, and command availability follows the current user's directory
' permissions.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.HelperWpf
Imports GaldeLio.Directory6.UI.HelperWpf
Imports GaldeLio.Localisation
Imports GaldeLio.Directory6.My.Resources
Imports Microsoft.Win32
Imports Prism.Commands
Imports Telerik.Windows
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Controls.TreeView
Imports Telerik.Windows.Data
Imports Telerik.Windows.DragDrop
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives


Namespace ContactCollectionUi
Public Class ContactCollectionView
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Chooses which grid layout UpdateDockingLayout builds: Left puts the contacts grid in the
    ''' third column beside the tree, Top puts it in the third row below.
    ''' </summary>
    Public Enum ViewDockingEnum
        Left
        Top
    End Enum

    ''' <summary>
    ''' Raised with the fully read contact when a grid row is activated or a list item is
    ''' double-clicked.
    ''' </summary>
    Public Event ContactDoubleClicked(sender As Object, e As DirectoryEventArgs)
    ''' <summary>
    ''' Raised by the copy command with a duplicated contact that has not been written to the
    ''' database by this class.
    ''' </summary>
    Public Event OpenNewContact(sender As Object, e As DirectoryEventArgs)
    ''' <summary>
    ''' Raised by the open command with the contact read from the database and the row's Reference.
    ''' </summary>
    Public Event OpenContact(sender As Object, e As DirectoryEventArgs)

    ''' <summary>
    ''' Open, export and print need only a contact parameter, with no permission check; see
    ''' IsContactSelected.
    ''' </summary>
    Public Property OpenContactCommand As New DelegateCommand(Of FilteredContact)(AddressOf OnOpenContact, AddressOf IsContactSelected)
    ''' <summary>
    ''' The category commands receive a Category as parameter; NewCategoryCommand treats it as the
    ''' parent of the category it creates.
    ''' </summary>
    Public Property NewCategoryCommand As New DelegateCommand(Of Category)(AddressOf CreateNewCategory, AddressOf CanEditDirectorySettings)
    Public Property RenameCategoryCommand As New DelegateCommand(Of Category)(AddressOf RenameCategory, AddressOf CanEditDirectorySettings)
    Public Property DeleteCategoryCommand As New DelegateCommand(Of Category)(AddressOf DeleteCategory, AddressOf CanEditDirectorySettings)

    ''' <summary>
    ''' Denies only when the permissions object exists and its CanEditDirectorySettings flag is
    ''' false. If the database, user or permissions is Nothing, the commands stay enabled. The
    ''' parameter is ignored.
    ''' </summary>
    Private Function CanEditDirectorySettings(obj As Object) As Boolean
        If ViewModel.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditDirectorySettings Then Return False
        Return True
    End Function

    Public Property CopyContactCommand As New DelegateCommand(Of FilteredContact)(AddressOf OnCopyContact, AddressOf CanCopyContact)

    ''' <summary>
    ''' Requires a contact and, when permissions are known, CanEditContacts; unlike
    ''' CanEditDirectorySettings it also tolerates a Nothing view model.
    ''' </summary>
    Private Function CanCopyContact(obj As FilteredContact) As Boolean
        If obj Is Nothing Then Return False
        If ViewModel?.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditContacts Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Re-runs the current filter with the search box text; RestoreContact executes this after a
    ''' successful restore so the filtered list is rebuilt.
    ''' </summary>
    Public Property RefreshContactsCommand As New DelegateCommand(AddressOf OnFilterContacts)

    Private Sub ContactCollectionView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Setting Language from the thread culture makes WPF bindings in this control format dates
        ' and numbers with that culture instead of the default en-US.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        ' Layout is built on load as well as in the ViewDocking setter, because values applied
        ' through XAML or bindings go straight to SetValue and skip that setter.
        UpdateDockingLayout()
    End Sub

    Public Shared ReadOnly ViewDockingProperty As DependencyProperty = DependencyProperty.Register("ViewDocking", GetType(ViewDockingEnum), GetType(ContactCollectionView), New PropertyMetadata(Nothing))
    Public Property ViewDocking As ViewDockingEnum
        Get
            Return GetValue(ViewDockingProperty)
        End Get
        Set(value As ViewDockingEnum)
            SetValue(ViewDockingProperty, value)
            ' Rebuilds the grid rows and columns immediately when the property is set from code.
            UpdateDockingLayout()
        End Set
    End Property

    Public Shared ReadOnly IsEditableProperty As DependencyProperty = DependencyProperty.Register("IsEditable", GetType(Boolean), GetType(ContactCollectionView), New PropertyMetadata(Nothing))
    Public Property IsEditable As Boolean
        Get
            Return GetValue(IsEditableProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsEditableProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' WithEvents mirror of the ViewModel dependency property, kept so _ViewModel_PropertyChanged
    ''' is attached to whichever view model is current; assigning a new value detaches the handler
    ''' from the old one.
    ''' </summary>
    WithEvents _ViewModel As ContactCollectionViewModel
    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(ContactCollectionViewModel), GetType(ContactCollectionView), New PropertyMetadata(AddressOf ViewModelChangedCallback))
    ''' <summary>
    ''' Runs on every change of ViewModel, including changes made by bindings, and copies the new
    ''' value into _ViewModel.
    ''' </summary>
    Private Shared Sub ViewModelChangedCallback(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim ContactCollectionView As ContactCollectionView = d
        If ContactCollectionView IsNot Nothing Then
            ContactCollectionView._ViewModel = ContactCollectionView.ViewModel
        End If
    End Sub
    Public Property ViewModel As ContactCollectionViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get
        Set(value As ContactCollectionViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Enter in the search box applies the filter; other keys only edit the text.
    ''' </summary>
    Private Sub ComboBox_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then OnFilterContacts()
    End Sub

    ''' <summary>
    ''' Passes the search box's current text to the view model's filter command; handlers that
    ''' change the category set ViewModel.SelectedCategory before calling this.
    ''' </summary>
    Private Sub OnFilterContacts()
        ViewModel.FilterContactsCommand.Execute(FindComboBox.Text)
    End Sub

    ''' <summary>
    ''' Picking an entry from the drop-down list re-filters without needing Enter.
    ''' </summary>
    Private Sub FindComboBox_DropDownClosed(sender As Object, e As EventArgs)
        OnFilterContacts()
    End Sub

    ''' <summary>
    ''' When the tree's bound data is updated, the first top-level item is expanded so its children
    ''' show. ContainerFromIndex returns Nothing if that container has not been generated yet, and
    ''' then nothing is expanded.
    ''' </summary>
    Private Sub ContactCategoriesTreeView_TargetUpdated(sender As Object, e As DataTransferEventArgs) Handles ContactCategoriesTreeView.TargetUpdated
        If ContactCategoriesTreeView?.Items IsNot Nothing AndAlso ContactCategoriesTreeView.HasItems Then
            Dim Item As RadTreeViewItem = ContactCategoriesTreeView.ItemContainerGenerator.ContainerFromIndex(0)
            If Item IsNot Nothing Then
                Item.IsExpanded = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the newly selected category and re-filters;
    ''' ContactCategoriesTreeView_SelectionChanged does the same for the tree's SelectionChanged
    ''' event.
    ''' </summary>
    Private Sub ContactCategoriesTreeView_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

        ViewModel.SelectedCategory = e.NewValue
        OnFilterContacts()
    End Sub

    ''' <summary>
    ''' Clears both definition collections before adding new ones, so switching docking leaves no
    ''' rows or columns from the other layout.
    ''' </summary>
    Private Sub UpdateDockingLayout()

        ViewGrid.ColumnDefinitions.Clear()
        ViewGrid.RowDefinitions.Clear()
        ' Left layout: the first column sizes to content but stays within 220 to 550 pixels, a
        ' second auto column follows, and the contacts grid fills the star column at index 2, at
        ' least 220 wide.
        If ViewDocking = ViewDockingEnum.Left Then
            ViewGrid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Star)})
            ViewGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(1, GridUnitType.Auto), .MinWidth = 220, .MaxWidth = 550})
            ViewGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(1, GridUnitType.Auto)})
            ViewGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(1, GridUnitType.Star), .MinWidth = 220})
            Grid.SetRow(ViewContactsGrid, 0)
            Grid.SetColumn(ViewContactsGrid, 2)
        ElseIf ViewDocking = ViewDockingEnum.Top Then
            ViewGrid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Auto), .MinHeight = 100})
            ViewGrid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Auto)})
            ViewGrid.RowDefinitions.Add(New RowDefinition With {.Height = New GridLength(1, GridUnitType.Star), .MinHeight = 350})
            ViewGrid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = New GridLength(1, GridUnitType.Star)})
            Grid.SetColumn(ViewContactsGrid, 0)
            Grid.SetRow(ViewContactsGrid, 2)
        End If
    End Sub

    ''' <summary>
    ''' Delete and restore exclude each other for a given contact: delete needs IsDeleted false,
    ''' restore needs it true, and both need CanEditContacts when permissions are known.
    ''' </summary>
    Public Property DeleteContactCommand As New DelegateCommand(Of FilteredContact)(AddressOf DeleteContact, AddressOf CanDeleteContact)
    Private Function CanDeleteContact(arg As FilteredContact) As Boolean
        If ViewModel?.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditContacts Then Return False
        Return arg IsNot Nothing AndAlso Not arg.IsDeleted
    End Function

    Public Property RestoreContactCommand As New DelegateCommand(Of FilteredContact)(AddressOf RestoreContact, AddressOf CanRestoreContact)
    Private Function CanRestoreContact(arg As FilteredContact) As Boolean
        If ViewModel?.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditContacts Then Return False
        Return arg IsNot Nothing AndAlso arg.IsDeleted
    End Function

    Public Property ExportContactAsVCardCommand As New DelegateCommand(Of FilteredContact)(AddressOf ExportContactAsVCard, AddressOf IsContactSelected)

    Public Property PrintContactCommand As New DelegateCommand(Of FilteredContact)(AddressOf PrintContactAsync, AddressOf IsContactSelected)

    Private Function IsContactSelected(arg As FilteredContact) As Boolean
        Return arg IsNot Nothing
    End Function

    ''' <summary>
    ''' The contact commands take the selected contact as parameter, so their can-execute checks are
    ''' re-queried whenever SelectedContact changes.
    ''' </summary>
    Private Sub _ViewModel_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        Select Case e.PropertyName
            Case NameOf(ContactCollectionViewModel.SelectedContact)
                RaiseAllDelegateCommandCanExecutes(Me)
        End Select
    End Sub

    ''' <summary>
    ''' Right-click selects the row under the pointer and makes it the view model's SelectedContact,
    ''' so a command run afterwards targets the clicked row rather than the earlier selection.
    ''' </summary>
    Private Sub ContactsGrid_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ContactsGrid.MouseRightButtonDown
        Dim Row = FindParent(Of GridViewRow)(e.OriginalSource)
        If Row IsNot Nothing Then
            Row.IsSelected = True
            ViewModel.SelectedContact = Row.DataContext
        End If
    End Sub

    Private Sub ContactCategoriesTreeView_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ContactCategoriesTreeView.SelectionChanged
        ' Count is used as a condition, so any added item makes it true; a selection change that
        ' only removes items leaves the category and filter unchanged.
        If e.AddedItems.Count Then
            ViewModel.SelectedCategory = e.AddedItems(0)
            OnFilterContacts()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the grid's right-click: selects the tree item under the pointer and makes
    ''' its category current, but this handler itself does not run the filter.
    ''' </summary>
    Private Sub ContactCategoriesTreeView_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ContactCategoriesTreeView.MouseRightButtonDown
        Dim Item As RadTreeViewItem = FindParent(Of RadTreeViewItem)(e.OriginalSource)
        If Item IsNot Nothing Then
            Item.IsSelected = True
            ViewModel.SelectedCategory = Item.DataContext
        End If
    End Sub

    ''' <summary>
    ''' Drags may start from the tree or the grid, while drops and completion are handled only on
    ''' the tree. The final True asks for events already marked handled as well, so these run even
    ''' when the controls' own drag logic has handled them.
    ''' </summary>
    Private Sub ContactCollectionView_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        DragDropManager.AddDragInitializeHandler(ContactCategoriesTreeView, AddressOf Me.OnDragFromTreeInitialize, True)
        DragDropManager.AddDragInitializeHandler(ContactsGrid, AddressOf Me.OnDragFromGridInitialize, True)
        DragDropManager.AddDragDropCompletedHandler(ContactCategoriesTreeView, AddressOf Me.OnDragCompleted, True)
        DragDropManager.AddDropHandler(ContactCategoriesTreeView, AddressOf Me.OnDropped, True)
    End Sub

    ''' <summary>
    ''' Tree drags carry a TreeViewDragDropOptions payload. A category whose Reference is 1 has its
    ''' data and drag visual cleared so nothing is carried; other categories may only be moved;
    ''' non-category items get no allowed effect.
    ''' </summary>
    Private Sub OnDragFromTreeInitialize(sender As Object, e As DragInitializeEventArgs)
        Dim Payload = TryCast(DragDropPayloadManager.GetDataFromObject(e.Data, TreeViewDragDropOptions.Key), TreeViewDragDropOptions)
        If Payload IsNot Nothing Then
            If TypeOf TryCast(Payload.DragSourceItem, RadTreeViewItem).DataContext Is Category Then
                If CType(TryCast(Payload.DragSourceItem, RadTreeViewItem).DataContext, Category).Reference = 1 Then
                    e.Data = Nothing
                    e.DragVisual = Nothing
                Else
                    e.AllowedEffects = DragDropEffects.Move
                End If
            Else
                e.AllowedEffects = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' Grid drags are allowed only from elements whose data context is a FilteredContact; contacts
    ''' with AllowLogin need CanEditUsers, all others need CanEditContacts. Any exception in these
    ''' checks is swallowed.
    ''' </summary>
    Private Sub OnDragFromGridInitialize(sender As Object, e As DragInitializeEventArgs)
        Try
            If TryCast(e.OriginalSource, FrameworkElement)?.DataContext IsNot Nothing AndAlso TypeOf (CType(e.OriginalSource, FrameworkElement).DataContext) Is FilteredContact Then
                If CType(e.OriginalSource, FrameworkElement).DataContext.AllowLogin Then
                    ' If any link in the permissions chain is Nothing, the nullable Boolean makes
                    ' the condition not true and the drag goes ahead, matching the can-execute
                    ' checks that allow when permissions are unknown.
                    If Not ViewModel?.DirectoryDatabase?.CurrentUser?.DirectoryPermissions?.CanEditUsers Then
                        e.Cancel = True
                        Return
                    End If
                Else
                    If Not ViewModel?.DirectoryDatabase?.CurrentUser?.DirectoryPermissions?.CanEditContacts Then
                        e.Cancel = True
                        Return
                    End If
                End If
                e.AllowedEffects = DragDropEffects.Move
            Else
                ' Header cells are left alone so the grid's own header dragging is not cancelled;
                ' any other non-contact source cancels the drag.
                If Not TypeOf (e.OriginalSource) Is GridViewHeaderCell Then
                    e.AllowedEffects = DragDropEffects.None
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Marks completion handled so no further handler reacts to the finished drag on the tree.
    ''' </summary>
    Public Sub OnDragCompleted(sender As Object, e As DragDropCompletedEventArgs)

        e.Handled = True

    End Sub

    ''' <summary>
    ''' A drop on the tree carries either a grid row (a contact) or a tree item (a category). For a
    ''' contact, the full record is read, its Category set to the category under the drop point, and
    ''' written back. The row's CategoryDescription is refreshed only after a successful write, so a
    ''' failed write leaves the grid showing the old category.
    ''' </summary>
    Private Async Sub OnDropped(sender As Object, e As Telerik.Windows.DragDrop.DragEventArgs)
        e.Handled = True
        Dim Row As Object = e.Data.GetData(GetType(GridViewRow))
        If Row IsNot Nothing Then
            Dim Contact As FilteredContact = TryCast(Row.dataContext, FilteredContact)
            If Contact IsNot Nothing Then
                ' The drop target is found by walking up from the element under the pointer to its
                ' RadTreeViewItem; dropping outside any category item leaves DropCategory Nothing
                ' and changes nothing.
                Dim DropCategory As Category = TryCast(TryCast(HelperWpf.FindParent(Of RadTreeViewItem)(e.OriginalSource)?.DataContext, Category), Category)
                If DropCategory IsNot Nothing Then
                    Try
                        Dim FullContact = Await ViewModel.DirectoryDatabase.ReadContactAsync(Contact.Reference, True)
                        If FullContact IsNot Nothing Then
                            FullContact.Category = DropCategory.Reference
                            If Await ViewModel.DirectoryDatabase.WriteContactAsync(FullContact, True) Then
                                Contact.CategoryDescription = ViewModel.GetCategoryName(DropCategory.Reference)
                            End If
                        End If
                    Catch ex As Exception
                        ReportError(ex.Message, ex, False)
                    End Try
                End If
            End If
        Else
            ' With no grid row in the data this is a tree-to-tree drag, which the user must
            ' confirm; declining or a failed move sets no effect.
            Dim Options = TryCast(DragDropPayloadManager.GetDataFromObject(e.Data, TreeViewDragDropOptions.Key), TreeViewDragDropOptions)
            If Options IsNot Nothing Then
                Dim sourceCategory = TryCast(TryCast(Options.DragSourceItem, RadTreeViewItem)?.DataContext, Category)
                Dim DestinationCategory = TryCast(TryCast(Options.DropTargetItem, RadTreeViewItem)?.DataContext, Category)
                If sourceCategory IsNot Nothing AndAlso DestinationCategory IsNot Nothing Then

                    If MessageBox.Show(
                        String.Format(Directory6.My.Resources.DirectoryStringResources.MoveCategoryPromptText, sourceCategory.Description, DestinationCategory.Description),
                        GetApplicationTitle(),
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then

                        e.Effects = DragDropEffects.None
                        Exit Sub

                    End If

                    Try
                        Await ViewModel.DirectoryDatabase.MoveCategoryAsync(sourceCategory, DestinationCategory, False)
                        ' Categories are re-read after the move instead of patching the tree in
                        ' memory, so the rebuilt list reflects the new nesting.
                        Await ViewModel.ReadContactCategoriesAsync(False)
                        e.Effects = DragDropEffects.Move
                    Catch ex As Exception
                        e.Effects = DragDropEffects.None
                        ReportError(ex.Message, ex, False)
                    End Try

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes in the database first, and changes the in-memory tree only if that succeeds, by
    ''' passing the first entry of Categories and the deleted Reference to RemoveCategory. On
    ''' failure the tree is left as it was and the error names the category.
    ''' </summary>
    Private Async Sub DeleteCategory(obj As Category)

        If obj IsNot Nothing Then
            If MessageBox.Show(String.Format(Directory6.My.Resources.Directory6UIStringResources.DeleteCategoryPromptText, obj.Description), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                Try
                    Await ViewModel.DirectoryDatabase.DeleteCategoryAsync(obj, False)

                    ViewModel.RemoveCategory(ViewModel.Categories(0), obj.Reference)
                Catch ex As Exception
                    ReportError(String.Format(Directory6.My.Resources.Directory6UIStringResources.DeletingCategoryErrorText, obj.Description), ex, False)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a copy from the full stored contact: Reference is set to 0, a new GUID and current
    ''' UTC times are assigned, and the name gets the copy prefix. Nothing is written here; the copy
    ''' goes to OpenNewContact listeners, and a contact that cannot be read ends the method without
    ''' a message.
    ''' </summary>
    Private Async Sub OnCopyContact(obj As FilteredContact)

        If obj IsNot Nothing Then
            Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(obj.Reference, False)
            If Contact Is Nothing Then Exit Sub
            Contact.Reference = 0
            Contact.GUID = Guid.NewGuid
            Contact.LastModifiedDateUtc = Now.ToUniversalTime
            Contact.CreateDateUtc = Now.ToUniversalTime
            Contact.Name = GeneralResources.CopyOfText & Contact.Name
            RaiseEvent OpenNewContact(Me, New DirectoryEventArgs(Contact, Contact.Reference))
        End If

    End Sub

    ''' <summary>
    ''' The new description is written onto the passed Category before RenameCategoryAsync is
    ''' awaited; cancelling the input box leaves the category untouched.
    ''' </summary>
    Private Async Sub RenameCategory(obj As Category)

        If obj IsNot Nothing Then
            Dim GoodInputbox As GoodInputbox = New GoodInputbox() With {.Parameters = New GoodInputBoxParams}
            GoodInputbox.PromptText = Directory6.My.Resources.Directory6UIStringResources.RenameCategoryPromptText
            GoodInputbox.Title = GeneralResources.RenameCategoryMenuText
            GoodInputbox.AnswerText = obj.Description
            If GoodInputbox.ShowDialog = True Then
                obj.Description = GoodInputbox.AnswerText
                Await ViewModel.RenameCategoryAsync(obj)
            End If

        End If
    End Sub

    ''' <summary>
    ''' The passed category becomes the parent: the new one takes its Reference as ParentReference
    ''' and one deeper IndentLevel, e.g. a child of a level 2 category gets level 3. It joins the
    ''' parent's Categories only when AddNewCategoryAsync returns a category, and the selected tree
    ''' container is expanded so the child is visible.
    ''' </summary>
    Private Async Sub CreateNewCategory(obj As Category)
        If obj IsNot Nothing Then
            Dim GoodInputbox As GoodInputbox = New GoodInputbox() With {.Parameters = New GoodInputBoxParams}
            GoodInputbox.PromptText = Directory6.My.Resources.Directory6UIStringResources.NewCategoryPromptText
            GoodInputbox.Title = GeneralResources.CreateCategoryText
            GoodInputbox.AnswerText = GeneralResources.UntitledCategoryText
            If GoodInputbox.ShowDialog = True Then
                Dim Category As Category = New Category
                Category.ParentReference = obj.Reference
                Category.Description = GoodInputbox.AnswerText
                Category.IndentLevel = obj.IndentLevel + 1
                Dim AddedCategory = Await ViewModel.AddNewCategoryAsync(Category)
                If AddedCategory IsNot Nothing Then
                    obj.Categories.Add(AddedCategory)
                    Dim Container As RadTreeViewItem = ContactCategoriesTreeView.SelectedContainer
                    If Container IsNot Nothing Then
                        Container.IsExpanded = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' There is no null check on obj; when run through OpenContactCommand, IsContactSelected keeps
    ''' it non-null. A contact that cannot be read raises nothing.
    ''' </summary>
    Private Async Sub OnOpenContact(obj As FilteredContact)
        Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(obj.Reference, False)
        If Contact IsNot Nothing Then
            RaiseEvent OpenContact(Me, New DirectoryEventArgs(Contact, obj.Reference))
        End If
    End Sub

    ''' <summary>
    ''' Activating a grid row reads the full contact and raises ContactDoubleClicked; a contact that
    ''' cannot be read raises nothing.
    ''' </summary>
    Private Async Sub ContactsGrid_RowActivated(sender As Object, e As RowEventArgs) Handles ContactsGrid.RowActivated
        Dim Shortcut As FilteredContact = TryCast(e?.Row.DataContext, FilteredContact)
        If Shortcut IsNot Nothing Then
            Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(Shortcut.Reference, False)
            If Contact IsNot Nothing Then
                RaiseEvent ContactDoubleClicked(Me, New DirectoryEventArgs(Contact, Shortcut.Reference))
            End If
        End If
    End Sub

    ''' <summary>
    ''' List-view counterpart of ContactsGrid_RowActivated: only double-clicks whose source is a
    ''' ListViewItem holding a FilteredContact are acted on.
    ''' </summary>
    Private Async Sub ContactItem_MouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim Item As ListViewItem = TryCast(e.Source, ListViewItem)
        If Item IsNot Nothing Then
            Dim Shortcut As FilteredContact = TryCast(Item.Content, FilteredContact)
            If Shortcut IsNot Nothing Then
                Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(Shortcut.Reference, False)
                If Contact IsNot Nothing Then
                    RaiseEvent ContactDoubleClicked(Me, New DirectoryEventArgs(Contact, Shortcut.Reference))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: login-enabled contacts need CanEditUsers (skipped when permissions are
    ''' unknown), an already deleted contact is refused, then the user confirms. On success the row
    ''' is removed from FilteredContacts directly rather than re-filtering; a failed result shows
    ''' its message only when it carries one.
    ''' </summary>
    Private Async Sub DeleteContact(theContact As FilteredContact)

        Try
            If theContact IsNot Nothing Then
                If ViewModel.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing AndAlso theContact.AllowLogin AndAlso Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditUsers Then
                    MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.NoDeleteContactPermissionsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
                If theContact.ItemStatus.HasFlag(DirectoryItemStatusFlags.Deleted) Then
                    MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.ContactAlreadyDeletedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If
                If MessageBox.Show(String.Format(Directory6.My.Resources.DirectoryStringResources.DeleteContactPromptText, theContact.Name), GetApplicationTitle,
                                   MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    Try
                        Dim Result = Await ViewModel.DirectoryDatabase.DeleteContactAsync(theContact.Reference)
                        If CommonMethods.IsSuccess(Result) Then
                            ViewModel.FilteredContacts.Remove(theContact)
                        Else
                            If Result?.FailOrExceptionMessage > "" Then
                                MessageBox.Show($"{Result.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            End If
                        End If
                    Catch ex As Exception
                        ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.DeletingTheContactErrorText, theContact.Name), ex.Message, False)
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' No already-deleted check is made here, since CanRestoreContact enables the command only for
    ''' deleted contacts. Login-enabled contacts still need CanEditUsers when permissions are known,
    ''' and on success the list is re-filtered through RefreshContactsCommand before a notice is
    ''' shown.
    ''' </summary>
    Private Async Sub RestoreContact(theContact As FilteredContact)

        Try
            If theContact IsNot Nothing Then
                If ViewModel.DirectoryDatabase?.CurrentUser?.DirectoryPermissions IsNot Nothing Then
                    If theContact.AllowLogin Then
                        If Not ViewModel.DirectoryDatabase.CurrentUser.DirectoryPermissions.CanEditUsers Then
                            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.NoRestoreContactPermissionsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If
                    End If
                End If
                If MessageBox.Show(String.Format(Directory6.My.Resources.DirectoryStringResources.RestoreContactPromptText, theContact.Name), GetApplicationTitle,
                                   MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    Try
                        Dim Result = Await ViewModel.DirectoryDatabase.RestoreContactAsync(theContact.Reference)
                        If CommonMethods.IsSuccess(Result) Then
                            RefreshContactsCommand.Execute()
                            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.ContactRestoredWarningText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                        Else
                            If Result?.FailOrExceptionMessage > "" Then
                                MessageBox.Show($"{Result.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            End If
                        End If
                    Catch ex As Exception
                        ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.RestoringTheDeletedContactErrorText, theContact.Name), ex.Message, False)
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' The save dialog suggests the contact's name with a .vcf extension and asks before
    ''' overwriting. The contact is re-read from the database so the vCard comes from the full
    ''' record, and a blank vCard writes no file. Errors while reading, building or writing are
    ''' reported with the chosen path.
    ''' </summary>
    Private Async Sub ExportContactAsVCard(obj As FilteredContact)
        If obj IsNot Nothing Then
            Dim Dialog = New SaveFileDialog With
        {
            .Title = Directory6.My.Resources.DirectoryStringResources.ExportToVCardDialogText,
            .Filter = "vCard files (*.vcf)|*.vcf|All files (*.*)|*.*",
            .FileName = obj.Name & ".vcf",
            .FilterIndex = 0,
            .CheckPathExists = True,
            .AddExtension = True,
            .OverwritePrompt = True
        }
            If Dialog.ShowDialog = True Then
                Try

                    Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(obj.Reference, False)
                    Dim VCard = Contact.GetVCard
                    If Not String.IsNullOrWhiteSpace(VCard) Then
                        IO.File.WriteAllText(Dialog.FileName, VCard)
                    End If

                Catch ex As Exception
                    ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.ExportingTheContactErrorText, Dialog.FileName), ex, False)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The print dialog offers no page selection and a fixed range of page 1. The full contact is
    ''' read only after the dialog is accepted, and the paginator built from it and the database is
    ''' printed under the title it returns.
    ''' </summary>
    Private Async Sub PrintContactAsync(obj As FilteredContact)
        If obj IsNot Nothing Then
            EnterMethod2(DebugMode.Verbose, "")
            Dim Dialog As PrintDialog = New PrintDialog With {.CurrentPageEnabled = False, .MinPage = 1,
                    .MaxPage = 1, .SelectedPagesEnabled = False, .UserPageRangeEnabled = False}
            If Dialog.ShowDialog Then
                Dim Contact = Await ViewModel.DirectoryDatabase.ReadContactAsync(obj.Reference, False)
                Try
                    Dim Params = Await Printing.GetPrintDocumentPaginator(Contact, ViewModel.DirectoryDatabase)
                    Dialog.PrintDocument(Params.Paginator, Params.Title)
                Catch ex As Exception
                    AppendException(___BRDebug.DebugMode, ex)
                    ReportError(ex.Message, ex, False)
                End Try
            End If
            ExitMethod2(DebugMode.Verbose, "")
        End If
    End Sub

End Class
End Namespace
