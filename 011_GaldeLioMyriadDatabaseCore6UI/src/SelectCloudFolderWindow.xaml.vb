' A WPF dialog lets the user pick a Dropbox or OneDrive folder from a tree that loads lazily. On
' Loaded it builds one root node and calls GetFoldersAsync, which recurses along the parts of the
' initial path so that the deepest matching folder becomes the selection. Each listed folder gets
' a dummy child so the tree shows an expander. Expanding a node after loading reloads its
' children, and collapsing a node drops them again. Choosing a node sets SelectedPath and
' CanUseFolder, and DropboxHelper or OneDriveHelper must be set before the window loads.
Option Strict On

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Media
Imports Telerik.Windows
Imports Telerik.Windows.Controls

Public Class SelectCloudFolderWindow
    Inherits Window
    Implements INotifyPropertyChanged

    'Raising the PropertyChanged event
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    'Raise the NotifyPropertyChanged event
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _sourceType As CloudSourceEnum
    ''' <summary>
    ''' True from construction until Loaded finishes, so the Expanded handler ignores the expansions
    ''' that the initial path walk sets up.
    ''' </summary>
    Private _IsLoading As Boolean
    ''' <summary>
    ''' Set once the window starts closing, so that pending or recursive folder fetches stop.
    ''' </summary>
    Private _IsClosing As Boolean
    Private _FolderFound As Boolean
    ''' <summary>
    ''' Holds the last node matched against the initial path; this can be an ancestor of the wanted
    ''' folder if a deeper part never matched.
    ''' </summary>
    Private _InitialSelectedFolder As FolderInfo
    Private _InitialPath As String
    ''' <summary>
    ''' Lets only one user-triggered child reload run at a time, so two fetches never clear and fill
    ''' the same collections at once.
    ''' </summary>
    Private ReadOnly _OneDriveExpansionSemaphore As New System.Threading.SemaphoreSlim(1)

    Public Sub New(sourceType As CloudSourceEnum, initialPath As String)

        _sourceType = sourceType

        WindowTitle = String.Format(My.Resources.GeneralResources.SelectItemFolderText, EnumDescription(_sourceType))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _IsLoading = True
        _InitialPath = initialPath
        ' Stays busy until the Loaded handler has built the tree.
        IsBusy = True

    End Sub

    Public Enum CloudSourceEnum
        <Description("Dropbox")>
        Dropbox
        <Description("OneDrive")>
        OneDrive
    End Enum

    Private _WindowTitle As String
    Public Property WindowTitle As String
        Get
            Return _WindowTitle
        End Get
        Set(value As String)
            If _WindowTitle Is Nothing OrElse Not _WindowTitle.Equals(value) Then
                _WindowTitle = value
                NotifyPropertyChanged(NameOf(WindowTitle))
            End If
        End Set
    End Property

    Private _dropboxHelper As DropboxHelper
    Public Property DropboxHelper As DropboxHelper
        Get
            Return _dropboxHelper
        End Get
        Set(value As DropboxHelper)
            If _dropboxHelper Is Nothing OrElse Not _dropboxHelper.Equals(value) Then
                _dropboxHelper = value
                NotifyPropertyChanged(NameOf(DropboxHelper))
            End If
        End Set
    End Property

    Private _OneDriveHelper As AutoImporterOneDriveHelper
    Public Property OneDriveHelper As AutoImporterOneDriveHelper
        Get
            Return _OneDriveHelper
        End Get
        Set(value As AutoImporterOneDriveHelper)
            If _OneDriveHelper Is Nothing OrElse Not _OneDriveHelper.Equals(value) Then
                _OneDriveHelper = value
                NotifyPropertyChanged(NameOf(OneDriveHelper))
            End If
        End Set
    End Property

    Private _SelectedPath As String
    Public Property SelectedPath As String
        Get
            Return _SelectedPath
        End Get
        Private Set(value As String)
            ' For Dropbox the root is reported as "/", which keeps CanUseFolder false, as does an
            ' empty path for either source.
            If _sourceType = CloudSourceEnum.Dropbox AndAlso String.IsNullOrWhiteSpace(value) Then
                value = "/"
            End If
            If _SelectedPath Is Nothing OrElse Not _SelectedPath.Equals(value) Then
                _SelectedPath = value
                NotifyPropertyChanged(NameOf(SelectedPath))
                ' Only a path that is non-blank and not the root can be used.
                CanUseFolder = Not String.IsNullOrWhiteSpace(_SelectedPath) AndAlso _SelectedPath <> "/"
            End If
        End Set
    End Property

    Private _SelectedFolder As FolderInfo
    Public Property SelectedFolder As FolderInfo
        Get
            Return _SelectedFolder
        End Get
        Set(value As FolderInfo)
            If _SelectedFolder Is Nothing OrElse Not _SelectedFolder.Equals(value) Then
                _SelectedFolder = value
                NotifyPropertyChanged(NameOf(SelectedFolder))
                ' Any change of selection also sets SelectedPath, which in turn updates
                ' CanUseFolder.
                If _SelectedFolder Is Nothing Then
                    SelectedPath = Nothing
                Else
                    SelectedPath = _SelectedFolder.Path
                End If
            End If
        End Set
    End Property

    Private _CanUseFolder As Boolean
    Public Property CanUseFolder As Boolean
        Get
            Return _CanUseFolder
        End Get
        Private Set(value As Boolean)
            If Not _CanUseFolder.Equals(value) Then
                _CanUseFolder = value
                NotifyPropertyChanged(NameOf(CanUseFolder))
            End If
        End Set
    End Property

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged(NameOf(IsBusy))
            End If
        End Set
    End Property

    Private _Folders As New ObservableCollection(Of FolderInfo)
    Public Property Folders As ObservableCollection(Of FolderInfo)
        Get
            Return _Folders
        End Get
        Set(value As ObservableCollection(Of FolderInfo))
            If _Folders Is Nothing OrElse Not _Folders.Equals(value) Then
                _Folders = value
                NotifyPropertyChanged(NameOf(Folders))
            End If
        End Set
    End Property

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub SelectCloudFolderWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        _IsClosing = True
    End Sub

    Private Sub FoldersTreeView_Collapsed(sender As Object, e As RadRoutedEventArgs) Handles FoldersTreeView.Collapsed
        ' Collapsing throws away the loaded children and puts a dummy back, so the node shows an
        ' expander again and reloads fresh on the next expansion.
        Dim parent = TryCast(TryCast(e.OriginalSource, RadTreeViewItem)?.DataContext, FolderInfo)
        If parent IsNot Nothing Then
            parent.Folders.Clear()
            parent.Folders.Add(New FolderInfo With {.IsDummy = True})
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Refuses the root and an unset path, and keeps the dialog open with a warning.
        If SelectedPath Is Nothing OrElse SelectedPath = "/" Then
            MessageBox.Show(String.Format(My.Resources.GeneralResources.YouCannotUseTheRootFolderOfValueText, EnumDescription(_sourceType)), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        DialogResult = True
    End Sub

    Private Async Sub SelectCloudFolderWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Makes WPF format values by the thread's current culture and not by its default language.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

        HelperWpf.RemoveWindowControlBoxes(Me)

        Dim root As New FolderInfo
        root.Path = If(_sourceType = CloudSourceEnum.Dropbox, "", "")
        root.Name = EnumDescription(_sourceType)
        root.IsExpanded = True
        root.IsRoot = True

        Dim errorOccurred As Boolean

        Using New WaitCursor

            If _sourceType = CloudSourceEnum.Dropbox Then
                root.Icon = CType(TryFindResource("DropboxFolder16Image"), ImageSource)
            Else
                root.Icon = CType(TryFindResource("OneDrive16Image"), ImageSource)
            End If

            Dim pathParts As List(Of String) = Nothing
            ' Example: "/Photos/2020" splits and filters to ["Photos","2020"], and inserting ""
            ' gives ["","Photos","2020"], so the index of each part equals the Level of the node
            ' it must match.
            If Not String.IsNullOrWhiteSpace(_InitialPath) AndAlso Not _InitialPath = "/" Then
                pathParts = Split(_InitialPath, "/").Where(Function(s) Not String.IsNullOrWhiteSpace(s)).ToList
                pathParts.Insert(0, "")
            End If


            Try 'We don't know if the target is alive

                ' A failure from either service is reported without rethrowing, and the tree still
                ' shows the root with whatever children were added before the error.
                Await GetFoldersAsync(root, HasItems(pathParts), pathParts)

            Catch ex As Exception
                errorOccurred = True
                ReportError(String.Format(My.Resources.GeneralResources.ReadingValueText, EnumDescription(_sourceType)), ex, False)

            End Try

            ' A new collection holding just the root replaces Folders, so the tree shows a single
            ' top node.
            Folders = New ObservableCollection(Of FolderInfo)({root})
            IsBusy = False

        End Using

        If Not errorOccurred Then
            ' The layout is updated so the tree has built its items for the nodes expanded during
            ' the walk before the selection is set.
            FoldersTreeView.UpdateLayout()
            SelectedFolder = _InitialSelectedFolder
            ' The initial path counts as found only when the selected node's full path equals it,
            ' ignoring case; a match on a partial path still selects the ancestor but triggers the
            ' warning.
            _FolderFound = (_InitialSelectedFolder IsNot Nothing AndAlso _InitialSelectedFolder.Path.Equals(_InitialPath, System.StringComparison.InvariantCultureIgnoreCase))
            If Not _FolderFound AndAlso Not String.IsNullOrWhiteSpace(_InitialPath) AndAlso _InitialPath <> "/" Then
                MessageBox.Show(String.Format(My.Resources.GeneralResources.TheItemFolderPathWasNotFound, _sourceType, _InitialPath), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
        End If

        ' Cleared last, so that from here on user expansions reach OnFolderExpandedAsync.
        _IsLoading = False

    End Sub

    Private Async Function GetFoldersAsync(parent As FolderInfo, selectPath As Boolean, pathParts As List(Of String)) As Task

        ' Stops the recursion and the reloads after Closing has fired.
        If _IsClosing Then Return

        Dim folderPath = If(parent.Path, "")
        ' Removes the dummy child, or any stale children, before the real list is added.
        parent.Folders.Clear()

        Select Case _sourceType
            Case CloudSourceEnum.Dropbox
                Dim metadata = Await DropboxHelper.GetFoldersAsync(folderPath)
                For Each item In metadata
                    Dim folder = item.AsFolder
                    ' Skips an entry whose path equals the folder being listed, so a folder never
                    ' appears as its own child.
                    If String.Equals(folder.PathLower, folderPath, StringComparison.InvariantCultureIgnoreCase) Then Continue For
                    Dim newItem As New FolderInfo With {.Path = folder.PathDisplay, .Name = folder.Name, .Level = parent.Level + 1}
                    newItem.Icon = DropboxHelper.GetImageSourceForFolderMetadata(Me, folder, newItem.Tooltip)
                    newItem.Folders.Add(New FolderInfo With {.IsDummy = True})
                    parent.Folders.Add(newItem)
                    ' The Level check keeps the pathParts index in range, and matching stops below
                    ' the last part.
                    If selectPath AndAlso newItem.Level <= pathParts.Count - 1 Then
                        Dim thisPart = pathParts(newItem.Level)
                        If String.Equals(newItem.Name, thisPart, StringComparison.InvariantCultureIgnoreCase) Then
                            ' On a match the parent is expanded and the node becomes the selection
                            ' candidate, so deeper matches later replace it.
                            parent.IsExpanded = True
                            _InitialSelectedFolder = newItem
                            ' The last part has been reached, so this node is the target and is
                            ' not expanded; the loop still goes on adding the remaining siblings.
                            If newItem.Level >= pathParts.Count - 1 Then Continue For
                            newItem.IsExpanded = True
                            ' Recurses into the matched child before its later siblings are added,
                            ' so the walk opens one branch at a time down the path.
                            Await GetFoldersAsync(newItem, HasItems(pathParts), pathParts)
                        End If
                    End If
                Next

            Case CloudSourceEnum.OneDrive
                ' The OneDrive helper gets parent.Path as it is, which is Nothing for the root,
                ' and not the empty string used for Dropbox.
                Dim result = Await OneDriveHelper.GetChildFoldersAsync(parent.Path)
                For Each folder In result.Result
                    ' OneDrive entries are not filtered against the parent path, unlike the
                    ' Dropbox branch.
                    Dim newItem As New FolderInfo With {.Path = folder.Path, .Name = folder.DriveItem.Name, .Level = parent.Level + 1}
                    newItem.Icon = CType(TryFindResource("OneDriveFolder16Image"), ImageSource)
                    newItem.Folders.Add(New FolderInfo With {.IsDummy = True})
                    parent.Folders.Add(newItem)
                    If selectPath AndAlso newItem.Level <= pathParts.Count - 1 Then
                        Dim thisPart = pathParts(newItem.Level)
                        If String.Equals(newItem.Name, thisPart, StringComparison.InvariantCultureIgnoreCase) Then
                            parent.IsExpanded = True
                            _InitialSelectedFolder = newItem
                            If newItem.Level >= pathParts.Count - 1 Then Continue For
                            newItem.IsExpanded = True
                            Await GetFoldersAsync(newItem, HasItems(pathParts), pathParts)
                        End If
                    End If
                Next

        End Select

    End Function

    Private Async Function OnFolderExpandedAsync(folder As FolderInfo) As Task

        Using wc As New WaitCursor(Me)
            Try
                ' Waits until any earlier expansion has finished, so a fast run of expansions
                ' reloads nodes in turn.
                Await _OneDriveExpansionSemaphore.WaitAsync()
                ' Passing False and Nothing means no path matching, so only this node's direct
                ' children are loaded.
                Await GetFoldersAsync(folder, False, Nothing)

            Catch ex As Exception
                ' Errors are reported here, so the Async Sub handler that awaits this never
                ' receives an exception.
                ReportError(String.Format(My.Resources.GeneralResources.ReadingValueText, EnumDescription(_sourceType)), ex, False)

            Finally
                _OneDriveExpansionSemaphore.Release()

            End Try

        End Using

    End Function

    Private Async Sub FoldersTreeView_Expanded(sender As Object, e As RadRoutedEventArgs) Handles FoldersTreeView.Expanded
        ' Expanded events raised while the initial path walk sets IsExpanded are ignored, because
        ' GetFoldersAsync is already filling those nodes and a second fetch would clear them.
        If _IsLoading Then Return
        Dim folder = TryCast(TryCast(e.OriginalSource, RadTreeViewItem)?.DataContext, FolderInfo)
        If folder Is Nothing Then Return

        Await OnFolderExpandedAsync(folder)

    End Sub

End Class
