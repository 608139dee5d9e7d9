' Supports the edit window's related-media list and its script-command tools. The window's
' related-items view model is the edited list, and every change to it is copied by index into the
' media item's RelatedMediaItems, so adding or removing items only needs to touch the view model.
' Drag-and-drop and browse-to-add apply the same rules: an item may not relate to itself, and all
' entries must share one content type. The script editor works in legacy or version-6 mode, chosen
' by SetCommandTextFormat. A command palette is built once from the registered commands and can be
' narrowed by filter text.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Text.Json
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports Prism.Commands
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' Copies the view model into the model list by position: existing slots are overwritten, extra
    ''' view-model entries are appended, and leftover model entries are trimmed from the end. For
    ''' example, with 3 view-model items and 5 model items, slots 0 to 2 are overwritten and the
    ''' last two are removed. Each entry is also refreshed from the database using the station's
    ''' attributes id.
    ''' </summary>
    Private Sub _RelatedMediaItemsViewModel_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _RelatedMediaItemsViewModel.CollectionChanged
        Dim MediaItems = _MediaItem.RelatedMediaItems
        For I = 0 To _RelatedMediaItemsViewModel.Count - 1
            If I >= MediaItems.Count Then
                MediaItems.Add(_RelatedMediaItemsViewModel(I).MediaItem)
            Else
                MediaItems(I) = _RelatedMediaItemsViewModel(I).MediaItem
            End If
            DbCoreShared.SetMediaItemViewModelFromDatabase(_RelatedMediaItemsViewModel(I), MyriadDatabase, StationId, MyriadDatabase.GetStationAttributesId(StationId))
        Next
        While MediaItems.Count > _RelatedMediaItemsViewModel.Count
            MediaItems.RemoveAt(MediaItems.Count - 1)
        End While
        ' Ensures a non-empty list always has a selection, which also sends the index to the model
        ' through the selection handler.
        If _RelatedMediaItemsViewModel.Count > 0 And _RelatedMediaItemsViewModel.SelectedIndex < 0 Then
            _RelatedMediaItemsViewModel.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the list selection onto the media item, using -1 when nothing is selected.
    ''' </summary>
    Private Sub _RelatedMediaItemsViewModel_SelectedMediaItemChangedEvent(sender As MediaItemsViewModel,
                                                                          selectedItem As MediaItemViewModel) Handles _RelatedMediaItemsViewModel.SelectedMediaItemChangedEvent
        If _MediaItem IsNot Nothing Then
            If selectedItem Is Nothing Then
                _MediaItem.SelectedRelatedMediaItemIndex = -1
            Else
                _MediaItem.SelectedRelatedMediaItemIndex = _RelatedMediaItemsViewModel.SelectedIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Handled to block a drop of the item being edited onto its own list. It also blocks an
    ''' item whose content type differs from the first entry's, so the list keeps a single content
    ''' type. An empty list accepts any type.
    ''' </summary>
    Private Sub _RelatedMediaItemsViewModel_DragDropPreviewEvent(sender As MediaItemsViewModel, e As MediaItemsViewModel.DragDropEventArgs) Handles _RelatedMediaItemsViewModel.DragDropPreviewEvent
        If _MediaItem IsNot Nothing AndAlso e IsNot Nothing AndAlso e.MediaItem IsNot Nothing Then
            If e.MediaItem.MediaId.Equals(_MediaItem.MediaId) Then
                e.Handled = True
            ElseIf _RelatedMediaItemsViewModel.Count > 0 Then
                If e.MediaItem.EffectiveContentType <> _RelatedMediaItemsViewModel.First().MediaItem.EffectiveContentType Then
                    MessageBox.Show("You can't mix and match different Content Types in the list for a Media item", ___BRGeneral.GetApplicationTitle(),
                                    MessageBoxButton.OK, MessageBoxImage.Warning)
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the self-reference check applies while dragging over the list. The content-type check
    ''' waits until the drop, so its warning box is not shown repeatedly during the drag.
    ''' </summary>
    Private Sub _RelatedMediaItemsViewModel_DragOverPreviewEvent(sender As MediaItemsViewModel, e As MediaItemsViewModel.DragDropEventArgs) Handles _RelatedMediaItemsViewModel.DragOverPreviewEvent
        If _MediaItem IsNot Nothing AndAlso e IsNot Nothing AndAlso e.MediaItem IsNot Nothing Then
            If e.MediaItem.MediaId.Equals(_MediaItem.MediaId) Then
                e.Handled = True
            End If
        End If
    End Sub

#Region "Remove Media List Item Command"

    Public ReadOnly Property RemoveMediaListItemCommand As DelegateCommand(Of MediaItemViewModel)
        Get
            Return _RemoveMediaListItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Removing from the view model raises CollectionChanged, which trims the model's related list
    ''' to match.
    ''' </summary>
    Private Sub RemoveMediaListItem(ByVal item As MediaItemViewModel)
        If item IsNot Nothing Then
            _RelatedMediaItemsViewModel.Remove(item)
        End If
    End Sub


#End Region

#Region "Add Media List Item Command"

    Public ReadOnly Property AddMediaListItemCommand As DelegateCommand
        Get
            Return _AddMediaListItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Applies the same self-reference and single-content-type rules as a drop, but warns in both
    ''' cases. The new view model is first filled with an attributes id of -1. Adding it raises
    ''' CollectionChanged, which stores it in the model and refreshes it again with the station's
    ''' attributes id.
    ''' </summary>
    Private Sub AddMediaListItem()
        If _MediaItem IsNot Nothing Then
            Dim MasterMediaItem = DbCoreUIShared.BrowseForMediaItem(MyriadDatabase, StationId, CurrentUser, Me, 0, MediaContentTypesEnum.Jingle)
            If MasterMediaItem IsNot Nothing Then
                If MasterMediaItem.MediaId.Equals(_MediaItem.MediaId) Then
                    MessageBox.Show("You cannot add this Media item to itself!",
                                    ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                ElseIf _RelatedMediaItemsViewModel.Count > 0 AndAlso
                        MasterMediaItem.EffectiveContentType <> _RelatedMediaItemsViewModel.First().MediaItem.EffectiveContentType Then
                    MessageBox.Show("You can't mix and match different Content Types in the list for a Media item",
                                    ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Else
                    Dim Item = New MediaItemViewModel(MasterMediaItem, False)
                    DbCoreShared.SetMediaItemViewModelFromDatabase(Item, MyriadDatabase, StationId, -1)
                    _RelatedMediaItemsViewModel.Add(Item)
                End If
            End If
        End If
    End Sub


#End Region

    Public ReadOnly Property InstallWebView2RuntimeCommand As DelegateCommand
        Get
            Return _InstallWebView2RuntimeCommand
        End Get
    End Property

    ''' <summary>
    ''' Opens the WebView2 runtime download page through the system's default handler. Any exception
    ''' is logged and swallowed, so the command never throws.
    ''' </summary>
    Private Sub InstallWebView2Runtime()
        Try
            Process.Start("https://go.microsoft.com/fwlink/p/?LinkId=2124703")
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides the editor mode from the script text. Lines are split on LF and normalised by
    ''' trimming, lower-casing and removing spaces, so a line such as "  CONST Script_Version = 6\r"
    ''' becomes "constscript_version=6" and counts as version 6. Text without that line is legacy.
    ''' Null text is not legacy.
    ''' </summary>
    Private Sub SetCommandTextFormat(text As String)
        If _MediaItem.MediaId = 0 Then
            'no version for jingle/event blocks for now.
            UseLegacyCommandFormat = False
        Else
            Dim lines As String() = If(text, "").Split(vbLf)
            Dim blnHasVersion = lines.FirstOrDefault(Function(s) s.Trim().ToLower().Replace(" ", "") = "constscript_version=6")
            UseLegacyCommandFormat = text IsNot Nothing AndAlso blnHasVersion Is Nothing
        End If
    End Sub

    Public Property UseLegacyCommandFormat As Boolean
        Get
            Return _UseLegacyCommandFormat
        End Get
        Set(value As Boolean)
            ' Changing the mode in either direction marks the window edited and removes every
            ' version line, matching case-insensitively. The Monaco visibility flag depends on
            ' this mode, so it is notified as well.
            If Not _UseLegacyCommandFormat.Equals(value) Then
                _UseLegacyCommandFormat = value
                IsEdited = True

                If Not String.IsNullOrWhiteSpace(MediaItem?.CommandText) Then
                    MediaItem.CommandText = Replace(MediaItem.CommandText, "CONST Script_Version = 6", "", 1, -1, CompareMethod.Text)
                End If

                NotifyPropertyChanged("UseLegacyCommandFormat")
                NotifyPropertyChanged("IsMonacoEditorVisible")
            End If
        End Set
    End Property

    Public ReadOnly Property IsMonacoEditorVisible As Boolean
        Get
            ' True only while the window is visible and the script uses the version-6 format.
            Return Me.IsVisible AndAlso Not UseLegacyCommandFormat
        End Get
    End Property

    Public ReadOnly Property HasCommands As Boolean
        Get
            Return _HasCommands
        End Get
    End Property

    Public Property FilteredCommands As List(Of SmoothEditCommandCategory)
        Get
            ' Falls back to the full command list until a filter has been set.
            If _FilteredCommands Is Nothing Then
                _FilteredCommands = AvailableCommands
            End If
            Return _FilteredCommands
        End Get
        Set
            ' Equals compares list references here, so assigning a newly built list always raises
            ' a notification.
            If _FilteredCommands Is Nothing OrElse Not _FilteredCommands.Equals(Value) Then
                _FilteredCommands = Value
                NotifyPropertyChanged("FilteredCommands")
            End If
        End Set
    End Property

    Public Property CommandsFilterText As String
        Get
            Return _CommandsFilterText
        End Get
        Set(value As String)
            ' Null or empty filter text restores the full list. Otherwise, a category whose
            ' description contains the text is kept whole, using the original object. In any other
            ' category, only the commands whose verb contains the text are kept, inside a new
            ' category of the same type. The match ignores case.
            If _CommandsFilterText Is Nothing OrElse Not _CommandsFilterText.Equals(value) Then
                _CommandsFilterText = value
                If _CommandsFilterText > "" Then
                    Dim i As New List(Of SmoothEditCommandCategory)
                    For Each p In AvailableCommands
                        If EnumDescription(p.CategoryType).IndexOf(value, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            i.Add(p)
                        Else
                            For Each c In p.Commands
                                If c.Verb.IndexOf(value, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                    ' The copy for the current category, if one exists, was added
                                    ' during this same loop, so it is always the last entry and
                                    ' LastOrDefault returns it.
                                    If Not i.Any(Function(x) x.CategoryType = p.CategoryType) Then
                                        i.Add(New SmoothEditCommandCategory() With {.CategoryType = p.CategoryType, .Commands = New List(Of CommandDetailsStructure)})
                                    End If
                                    i.LastOrDefault().Commands.Add(c)
                                End If
                            Next
                        End If
                    Next
                    FilteredCommands = i
                Else
                    FilteredCommands = AvailableCommands
                End If
                NotifyPropertyChanged("CommandsFilterText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Built on first access and cached: commands are grouped by Area, the groups are ordered by
    ''' area, and commands within each group are ordered by verb. Commands registered later do not
    ''' appear until the cache is rebuilt.
    ''' </summary>
    Public ReadOnly Property AvailableCommands As List(Of SmoothEditCommandCategory)
        Get
            If _AvailableCommands Is Nothing Then
                Dim Results As New List(Of SmoothEditCommandCategory)
                ' Make sure we've got all there is to find...
                Dim Commands = ProcessorBase.GetAllCommands()
                For Each ResultGroup In (From C In Commands
                                         Group C
                                                    By Key = C.Area
                                                    Into Group
                                         Order By Key
                                         Select Group).ToList()
                    If ResultGroup.Any() Then
                        Dim newCategory = New SmoothEditCommandCategory With {
                                                        .CategoryType = ResultGroup.FirstOrDefault().Area}
                        newCategory.Commands = (From srg In ResultGroup Order By srg.Verb).ToList()
                        Results.Add(newCategory)
                    End If
                Next
                _AvailableCommands = Results
            End If
            Return _AvailableCommands
        End Get
    End Property


End Class
