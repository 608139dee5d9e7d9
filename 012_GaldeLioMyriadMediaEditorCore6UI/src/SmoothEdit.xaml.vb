' Edits one media item in a window: it keeps a list of related media items in step with the item,
' picks the script format for its command text, and offers a searchable catalogue of script
' commands. Related items are handled by content type. For ordinary items, changes to the list
' view model are copied into the item's RelatedMediaItems. For wrapper items, drops and removals
' mark the edit and call UpdateRelatedItemsFromViewModel. Adding and dropping both refuse the item
' itself and any item whose effective content type differs from the first entry. The command
' catalogue is built once and cached, and the filter text derives the filtered view from it.
Imports System.Collections.Specialized
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports Prism.Commands

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements IJogable

    Private WithEvents _MediaItem As MediaItem
    Private WithEvents _RelatedMediaItemsViewModel As MediaItemsViewModel

    Public Property RelatedMediaItemsViewModel As MediaItemsViewModel
        Get
            Return _RelatedMediaItemsViewModel
        End Get
        Private Set(value As MediaItemsViewModel)
            ' A null backing field always counts as a change. Because the field is declared
            ' WithEvents, assigning it moves every Handles method below from the old view model to
            ' the new one.
            If _RelatedMediaItemsViewModel Is Nothing OrElse Not _RelatedMediaItemsViewModel.Equals(value) Then
                _RelatedMediaItemsViewModel = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private Sub _RelatedMediaItemsViewModel_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _RelatedMediaItemsViewModel.CollectionChanged
        ' Wrapper items are skipped here, because their list is pushed through
        ' UpdateRelatedItemsFromViewModel from the drop and remove paths instead.
        If _MediaItem IsNot Nothing AndAlso _MediaItem.ContentType <> MediaContentTypesEnum.Wrapper Then
            Dim Items As MediaItems = _MediaItem.RelatedMediaItems
            ' Copies the view model into the item's list position by position, overwriting
            ' existing slots and appending beyond them, and refreshes each entry's
            ' database-derived fields with the station's attributes id.
            For D = 0 To _RelatedMediaItemsViewModel.Count - 1
                If D < Items.Count Then
                    Items(D) = _RelatedMediaItemsViewModel.Item(D).MediaItem
                Else
                    Items.Add(_RelatedMediaItemsViewModel.Item(D).MediaItem)
                End If
                DbCoreShared.SetMediaItemViewModelFromDatabase(_RelatedMediaItemsViewModel.Item(D), MyriadDatabase, StationId, MyriadDatabase.GetStationAttributesId(StationId))
            Next
            ' Trims any surplus tail, so with 4 stored items and 2 in the view model, slots 0 and
            ' 1 are overwritten and the last entry is removed twice, leaving 2.
            While Items.Count > _RelatedMediaItemsViewModel.Count
                Items.Remove(Items.Last)
            End While

            ' After a change that leaves items but no selection, the first one is selected, which
            ' in turn drives the selection handler below.
            If _RelatedMediaItemsViewModel.Count > 0 And _RelatedMediaItemsViewModel.SelectedIndex < 0 Then
                _RelatedMediaItemsViewModel.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub _RelatedMediaItemsViewModel_SelectedMediaItemChangedEvent(sender As MediaItemsViewModel, selectedItem As MediaItemViewModel) Handles _RelatedMediaItemsViewModel.SelectedMediaItemChangedEvent
        If _MediaItem IsNot Nothing Then
            ' Mirrors the list selection onto the media item, using -1 when the selection is
            ' cleared.
            If selectedItem Is Nothing Then
                _MediaItem.SelectedRelatedMediaItemIndex = -1
            Else
                _MediaItem.SelectedRelatedMediaItemIndex = _RelatedMediaItemsViewModel.SelectedIndex
            End If
        End If
    End Sub

    Private Sub _RelatedMediaItemsViewModel_DropDropItemChangedEvent(sender As MediaItemsViewModel, e As MediaItemsViewModel.DragDropEventArgs) Handles _RelatedMediaItemsViewModel.DropDropItemChangedEvent
        If _MediaItem IsNot Nothing Then
            ' Only wrapper items react to a completed drop, by flagging the edit and pushing the
            ' reordered list into the item.
            If _MediaItem.ContentType = MediaContentTypesEnum.Wrapper Then
                ViewModel.IsEdited = True
                UpdateRelatedItemsFromViewModel()
            End If
        End If
    End Sub

    Private Sub _RelatedMediaItemsViewModel_DragDropPreviewEvent(sender As MediaItemsViewModel, e As MediaItemsViewModel.DragDropEventArgs) Handles _RelatedMediaItemsViewModel.DragDropPreviewEvent
        If _MediaItem IsNot Nothing AndAlso e IsNot Nothing AndAlso e.MediaItem IsNot Nothing Then
            ' An item may not be dropped onto its own list, so a matching MediaId flags the event
            ' as handled.
            If e.MediaItem.MediaId.Equals(_MediaItem.MediaId) Then
                e.Handled = True
            Else
                ' The first related item sets the content type for the whole list, and a drop of
                ' any other effective type is refused with a warning; an empty list, or one whose
                ' first slot is cleared, accepts anything.
                If _RelatedMediaItemsViewModel.Count > 0 AndAlso _RelatedMediaItemsViewModel.First.MediaItem IsNot Nothing Then
                    If e.MediaItem.EffectiveContentType <> _RelatedMediaItemsViewModel.First.MediaItem.EffectiveContentType Then
                        MessageBox.Show(PlayoutStringResources.CantMixAndMatchDifferentContentTypesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub _RelatedMediaItemsViewModel_DragOverPreviewEvent(sender As MediaItemsViewModel, e As MediaItemsViewModel.DragDropEventArgs) Handles _RelatedMediaItemsViewModel.DragOverPreviewEvent
        If _MediaItem IsNot Nothing AndAlso e IsNot Nothing AndAlso e.MediaItem IsNot Nothing Then
            ' Applies the same self-reference check while dragging over the list, without the
            ' content type check or a message.
            If e.MediaItem.MediaId.Equals(_MediaItem.MediaId) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private _RemoveMediaListItemCommand As DelegateCommand(Of MediaItemViewModel)

    Public ReadOnly Property RemoveMediaListItemCommand As DelegateCommand(Of MediaItemViewModel)
        Get
            Return _RemoveMediaListItemCommand
        End Get
    End Property

    Private Sub RemoveMediaListItem(item As MediaItemViewModel)
        If item IsNot Nothing Then
            ' Wrapper slots are kept rather than removed: the entry's MediaItem is cleared so the
            ' list keeps its length, and the change is pushed explicitly. Other items are simply
            ' removed, which goes through the collection change handler.
            If ViewModel.MediaItem.ContentType = MediaContentTypesEnum.Wrapper Then
                Dim Index As Integer = _RelatedMediaItemsViewModel.IndexOf(item)
                If Index >= 0 Then
                    _RelatedMediaItemsViewModel(Index).MediaItem = Nothing

                End If
                ViewModel.IsEdited = True
                UpdateRelatedItemsFromViewModel()

            Else
                _RelatedMediaItemsViewModel.Remove(item)
            End If
        End If
    End Sub


    Private _SelectPerStationMediaItemCommand As DelegateCommand(Of MediaItemViewModel)

    Public ReadOnly Property SelectPerStationMediaItemCommand As DelegateCommand(Of MediaItemViewModel)
        Get
            Return _SelectPerStationMediaItemCommand
        End Get
    End Property


    Private _AddMediaListItemCommand As DelegateCommand

    Public ReadOnly Property AddMediaListItemCommand As DelegateCommand
        Get
            Return _AddMediaListItemCommand
        End Get
    End Property

    Private Sub AddMediaListItem()
        If _MediaItem IsNot Nothing Then
            ' The browser is limited to normal content, so nested wrappers cannot be picked, and
            ' cancelling returns Nothing and adds nothing.
            Dim SelectedItem As MediaItem = DbCoreUIShared.BrowseForMediaItem(MyriadDatabase, StationId, CurrentUser, Me, 0, MediaContentTypesEnum.Normal)
            If SelectedItem IsNot Nothing Then
                If SelectedItem.MediaId.Equals(_MediaItem.MediaId) Then
                    MessageBox.Show(PlayoutStringResources.CannotAddThisMediaItemToItselfText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    ' The same first-entry content type rule as the drag-and-drop preview applies
                    ' here.
                    If _RelatedMediaItemsViewModel.Count > 0 AndAlso _RelatedMediaItemsViewModel.First.MediaItem IsNot Nothing AndAlso SelectedItem.EffectiveContentType <> _RelatedMediaItemsViewModel.First.MediaItem.EffectiveContentType Then
                        MessageBox.Show(PlayoutStringResources.CantMixAndMatchDifferentContentTypesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Else
                        Dim AddedMediaItemViewModel As New MediaItemViewModel(SelectedItem, False)
                        ' Fills the new entry's database fields with -1 as the attributes id,
                        ' unlike the collection handler, which passes the station's attributes id.
                        DbCoreShared.SetMediaItemViewModelFromDatabase(AddedMediaItemViewModel, MyriadDatabase, StationId, -1)
                        _RelatedMediaItemsViewModel.Add(AddedMediaItemViewModel)
                    End If
                End If
            End If
        End If
    End Sub

    Private _InstallWebView2RuntimeCommand As DelegateCommand

    Public ReadOnly Property InstallWebView2RuntimeCommand As DelegateCommand
        Get
            Return _InstallWebView2RuntimeCommand
        End Get
    End Property

    Private Sub InstallWebView2Runtime()
        Try
            ' Opens the WebView2 runtime download page through the shell so the default browser
            ' handles it, and any failure is only logged.
            Process.Start(New ProcessStartInfo("https://go.microsoft.com/fwlink/p/?LinkId=2124703") With {.UseShellExecute = True})
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        End Try
    End Sub

    Private Sub SetCommandTextFormat(text As String)
        'For a Brand New file there is nothing to check! So set UseLegacy to false...
        If _MediaItem.MediaId = 0 Then
            UseLegacyCommandFormat = False
        Else
            ' Existing command text counts as the current format when one line, after trimming,
            ' lower-casing and removing spaces, reads constscript_version=6. For example, "CONST
            ' Script_Version = 6\r" trims to "CONST Script_Version = 6" and matches. Null text is
            ' treated as current, and non-null text without that line as legacy.
            Dim Lines() As String = (If(text, "")).Split(vbLf)
            Dim ScriptVersionLine = Lines.FirstOrDefault(Function(s)
                                                             Return s.Trim.ToLower.Replace(" ", "") = "constscript_version=6"
                                                         End Function)
            UseLegacyCommandFormat = text IsNot Nothing AndAlso ScriptVersionLine Is Nothing
        End If
    End Sub


    Private _UseLegacyCommandFormat As Boolean
    Public Property UseLegacyCommandFormat As Boolean
        Get
            Return _UseLegacyCommandFormat
        End Get
        Set(value As Boolean)
            ' On any real change, in either direction, this marks the window edited and strips the
            ' version marker case-insensitively from the command text. It also raises a
            ' notification for IsMonacoEditorVisible, whose value depends on this flag.
            If Not _UseLegacyCommandFormat.Equals(value) Then
                _UseLegacyCommandFormat = value
                IsEdited = True
                If Not String.IsNullOrWhiteSpace(MediaItem?.CommandText) Then
                    MediaItem.CommandText = Replace(MediaItem.CommandText, "CONST Script_Version = 6", "", , , CompareMethod.Text)
                End If
                NotifyPropertyChanged()
                NotifyPropertyChanged(NameOf(IsMonacoEditorVisible))
            End If
        End Set
    End Property

    Public ReadOnly Property IsMonacoEditorVisible As Boolean
        Get
            ' The code editor is shown only when the window is visible and the legacy format is
            ' off.
            Return IsVisible AndAlso Not UseLegacyCommandFormat
        End Get
    End Property

    Private _HasCommands As Boolean

    Public ReadOnly Property HasCommands As Boolean
        Get
            Return _HasCommands
        End Get
    End Property

    Private _FilteredCommands As List(Of SmoothEditCommandCategory)
    Public Property FilteredCommands As List(Of SmoothEditCommandCategory)
        Get
            ' Until a filter has been applied, the filtered view is the cached full catalogue
            ' itself, not a copy.
            If _FilteredCommands Is Nothing Then
                _FilteredCommands = AvailableCommands
            End If
            Return _FilteredCommands
        End Get
        Set(value As List(Of SmoothEditCommandCategory))
            If _FilteredCommands Is Nothing OrElse Not _FilteredCommands.Equals(value) Then
                _FilteredCommands = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private _CommandsFilterText As String
    Public Property CommandsFilterText As String
        Get
            Return _CommandsFilterText
        End Get
        Set(value As String)
            If _CommandsFilterText Is Nothing OrElse Not _CommandsFilterText.Equals(value) Then
                _CommandsFilterText = value
                ' Comparing with "" is false for Nothing and for an empty string, so both restore
                ' the full catalogue.
                If _CommandsFilterText > "" Then
                    Dim NewList As New List(Of SmoothEditCommandCategory)
                    For Each Cat As SmoothEditCommandCategory In AvailableCommands
                        ' A category whose description contains the filter is kept whole, as the
                        ' same instance. Otherwise only the commands whose verb contains the
                        ' filter are copied into a fresh category. For example, a 10-command
                        ' category with 2 matching verbs becomes a new category holding just those
                        ' 2.
                        If EnumFunctions.EnumDescription(Cat.CategoryType).IndexOf(value, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            NewList.Add(Cat)
                        Else
                            For Each Cmd As CommandDetailsStructure In Cat.Commands
                                If Cmd.Verb.IndexOf(value, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                    ' The fresh category is created on the first matching verb and
                                    ' is then the newest list entry, so LastOrDefault keeps
                                    ' appending later matches to it.
                                    If Not NewList.Any(Function(c) c.CategoryType = Cat.CategoryType) Then
                                        NewList.Add(New SmoothEditCommandCategory With {.CategoryType = Cat.CategoryType, .Commands = New List(Of CommandDetailsStructure)})
                                    End If
                                    NewList.LastOrDefault.Commands.Add(Cmd)
                                End If
                            Next
                        End If
                    Next
                    FilteredCommands = NewList
                Else
                    FilteredCommands = AvailableCommands
                End If
                NotifyPropertyChanged()
            End If
        End Set
    End Property


    Private _AvailableCommands As List(Of SmoothEditCommandCategory)
    Public ReadOnly Property AvailableCommands As List(Of SmoothEditCommandCategory)
        Get
            ' Built once from ProcessorBase.GetAllCommands and reused for every later filter: one
            ' category per command area, ordered by the area's description text, with commands
            ' sorted by verb within each.
            If _AvailableCommands Is Nothing Then
                _AvailableCommands = New List(Of SmoothEditCommandCategory)
                'Just to make it easier to maintain and not have to extend the category enumeration in MyriadRadioMediaWrapperScripts
                'we will create categories using the enumeration in CommandProcessorAreaEnum

                For Each Cat In From C In ProcessorBase.GetAllCommands Group C By Area = C.Area Into Grp = Group Order By EnumFunctions.EnumDescription(Area)
                    ' Entries with no commands are skipped, and the area is read from the first
                    ' command because all commands in an entry share it.
                    If Cat.Grp.Any Then
                        Dim NewCat As New SmoothEditCommandCategory With {.CategoryType = Cat.Grp.FirstOrDefault.Area}
                        NewCat.Commands = (From C In Cat.Grp Order By C.Verb).ToList
                        _AvailableCommands.Add(NewCat)
                    End If
                Next
            End If
            Return _AvailableCommands
        End Get
    End Property


End Class
