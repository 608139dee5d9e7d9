' Shows one favourites set as a grid of keys and keeps it in step with a FavouritesModel. Setting
' ViewModel, and each CurrentSetChanged event, refills FavouritesList through
' UpdateFavouritesAsync, which a one-slot semaphore keeps to one run at a time. The list holds
' only the first NumberColumns × NumberRows entries, and UpdateFavouriteItemSizes splits the
' control's actual size across that grid. Clicking a key either fires it or, in clear-key mode,
' empties it. Drag and drop moves, copies or adds media into slots. Changes are saved to file only
' when the user may edit that set type. Grid size and set-list expansion are written through to
' the tile preferences object.
Imports System.ComponentModel

Imports System.Collections.ObjectModel
Imports System.Xml.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GongSolutions.Wpf.DragDrop

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Common
Imports GaldeLio.Common6.XmlFn


Imports Telerik.Windows.Controls
Imports System.Threading
''' <summary>
''' A tile view for favourites that takes part in the host's tile, preferences, station and ribbon
''' contracts, and acts as the drag-and-drop target for its keys.
''' </summary>
Public Class FavouritesSetView
    Implements IViewTileDatabase, INotifyPropertyChanged, IDropTarget, IViewTilePreferences, IViewTileStation, IViewRibbon

    ''' <summary>
    ''' The converter the view's keys use to be drag sources only when the set is not read only.
    ''' </summary>
    Public Shared ReadOnly Property InverseBooleanConverter As IValueConverter = GaldeLio.Common6.UI.LogicalInverseConverter.Default

    Public ReadOnly Property TileTitle As String Implements IViewTileDatabase.TileTitle
        Get
            Return MyriadDatabaseCore6.My.Resources.FavouritesResources.FavouritesText
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Backing field for IsRibbonMinimised; the setter raises PropertyChanged only when the value
    ''' really changes.
    ''' </summary>
    Dim _IsRibbonMinimised As Boolean
    Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return _IsRibbonMinimised
        End Get
        Set(Value As Boolean)
            If Not _IsRibbonMinimised.Equals(Value) Then
                _IsRibbonMinimised = Value
                NotifyPropertyChanged("IsRibbonMinimised")
            End If
        End Set
    End Property


    Public Property SharedSettings As SharedSettings Implements IViewTileStation.SharedSettings

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase

    ''' <summary>
    ''' -1 means the view is not locked to a station; SetXml and GetXml store and restore this
    ''' value.
    ''' </summary>
    Dim _LockToStationId As Integer = -1
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(Value As Integer)
            If Not _LockToStationId.Equals(Value) Then
                ' setting a station id for the lock when _lockToStationId transitions from -1 (just about the only value that's clearly not a genuine station id) to something else makes that station id the locked one
                _LockToStationId = Value
                ' Any value of zero or more also becomes the current StationId, so a locked view
                ' shows the locked station at once.
                If _LockToStationId >= 0 Then StationId = _LockToStationId
                NotifyPropertyChanged("LockToStationId")
            End If
        End Set
    End Property

    Dim _StationId As Integer = -1
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            ' While a lock is set (zero or more), the lock wins over whatever was stored in
            ' _StationId.
            If _LockToStationId < 0 Then
                Return _StationId
            Else
                Return _LockToStationId
            End If
        End Get
        Set(Value As Integer)
            ' Once a database is attached, a locked view turns any assigned station into the
            ' locked one. For example, with lock 3 and StationId set to 7, _StationId stores 3.
            If MyriadDatabase IsNot Nothing Then
                If _LockToStationId >= 0 Then
                    Value = _LockToStationId
                End If
            End If
            If Not _StationId.Equals(Value) Then
                _StationId = Value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Dim _AttributesStationId As Integer
    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
        Set(Value As Integer)
            If Not _AttributesStationId.Equals(Value) Then
                _AttributesStationId = Value
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
    End Property

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

    Dim _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IViewTileDatabase.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' When no user was held yet, any assignment, even Nothing, is stored and raises the
            ' event.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Sub ProcessUserLoggingOut() Implements IViewTileDatabase.ProcessUserLoggingOut

    End Sub

    Dim _MetricsWatcher As New ViewWatcher(Me)
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTileDatabase.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    Sub StartTile() Implements IViewTileDatabase.StartTile

    End Sub

    Sub RestartTile() Implements IViewTileDatabase.RestartTile

    End Sub

    Sub StopTile(unloading As Boolean) Implements IViewTileDatabase.StopTile

    End Sub

    ''' <summary>
    ''' A missing settings element clears the lock. Otherwise lockToStationId is read with -1 as the
    ''' default, so an element without it also leaves the view unlocked. The function returns True
    ''' in both cases.
    ''' </summary>
    Public Function SetXml(ByVal x As XElement, ByVal layoutBasePath As String) As Boolean Implements IViewTileDatabase.SetXml
        If x Is Nothing Then
            LockToStationId = -1
        Else
            LockToStationId = ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)
        End If

        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTileDatabase.GetXml
        ' Writes the single lockToStationId setting that SetXml reads back, so a saved layout
        ' restores the station lock.
        Dim xResults As New XElement(XName.Get("favouriteSetViewSettings", ""))
        xResults.Add(ToXElement(LockToStationId, XName.Get("lockToStationId")))
        Return xResults
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property ReadOnlyMode As Boolean
        Get
            Return CBool(Me.GetValue(ReadOnlyModeProperty))
        End Get
        Set(value As Boolean)
            Me.SetValue(ReadOnlyModeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. While it is True, DragOver and Drop mark every drop as not handled, so
    ''' the keys cannot be rearranged or filled.
    ''' </summary>
    Public Shared ReadOnly ReadOnlyModeProperty As DependencyProperty = DependencyProperty.Register("ReadOnlyMode", GetType(Boolean), GetType(FavouritesSetView), New PropertyMetadata(False))


    ''' <summary>
    ''' WithEvents lets _ViewModel_CurrentSetChanged refresh the grid whenever the model switches
    ''' sets.
    ''' </summary>
    Private WithEvents _ViewModel As FavouritesModel
    Public Property ViewModel As FavouritesModel
        Get
            Return _ViewModel
        End Get
        Set(value As FavouritesModel)
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value

                ' Selects the outlook item for the current set's type (network, personal or
                ' shared) on the UI thread. Any exception from that is swallowed, so assigning the
                ' model always goes on to refresh the list.
                If _ViewModel?.CurrentSet IsNot Nothing Then
                    Try
                        DispatchService.Invoke(
                            Sub()
                                Select Case _ViewModel.CurrentSet.SetType
                                    Case FavouritesTypeEnum.Network
                                        NetworkSetsOutlookItem.IsSelected = True
                                    Case FavouritesTypeEnum.Personal
                                        PersonalSetsOutlookItem.IsSelected = True
                                    Case FavouritesTypeEnum.Shared
                                        SharedSetsOutlookItem.IsSelected = True
                                End Select
                            End Sub)
                    Catch ex As Exception
                    End Try
                End If

                ' The call is not awaited, so the property change is raised before the grid has
                ' been refilled.
                UpdateFavouritesAsync()
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property

    Private Async Sub _ViewModel_CurrentSetChanged(sender As FavouritesModel, e As FavouritesModel.CurrentSetChangedEventArgs) Handles _ViewModel.CurrentSetChanged
        Await UpdateFavouritesAsync()
    End Sub


    ''' <summary>
    ''' Starts with one free slot, so only one UpdateFavouritesAsync runs at a time and overlapping
    ''' refreshes run in order.
    ''' </summary>
    Private _UpdateSlim As New SemaphoreSlim(1)

    ''' <summary>
    ''' Rebuilds FavouritesList on the UI thread from the current set. With no model or no set, the
    ''' result is an empty list.
    ''' </summary>
    Private Async Function UpdateFavouritesAsync() As Task
        Await _UpdateSlim.WaitAsync()
        Try
            Await DispatchService.InvokeAsyncFn(
                Sub()
                    ' The old collection is cleared before a new one is assigned, so anything
                    ' still bound to it ends up empty instead of stale.
                    FavouritesList?.Clear()
                    If _ViewModel Is Nothing OrElse _ViewModel.CurrentSet Is Nothing Then
                        FavouritesList = New ObservableCollection(Of FavouriteItemViewModel)
                        Return
                    End If
                    Try
                        ' Only the slots the grid can show are kept. For example, 4 columns × 5
                        ' rows takes the first 20 favourites. If this fails, the list stays as the
                        ' fresh empty assignment from before or as the previous instance cleared.
                        FavouritesList = New ObservableCollection(Of FavouriteItemViewModel)(_ViewModel.CurrentSet.FavouritesList.Take(_NumberColumns * _NumberRows))
                    Catch ex As Exception
                    End Try
                End Sub)
        Catch ex As Exception
        Finally
            ' Released in Finally so that a failed refresh does not block every later one.
            _UpdateSlim.Release()
        End Try
    End Function

    Dim _NumberColumns As Integer = 4
    Public Property NumberColumns As Integer
        Get
            Return _NumberColumns
        End Get
        Set(value As Integer)
            ' Changing the column count is written through to the preferences, then the grid
            ' contents and key sizes are recomputed. NumberRows below follows the same steps.
            If value <> _NumberColumns Then
                _NumberColumns = value
                NotifyPropertyChanged("NumberColumns")
                If _TilePreferences IsNot Nothing Then
                    _TilePreferences.NumberColumns = value
                End If
                UpdateFavouritesAsync()
                UpdateFavouriteItemSizes()
            End If
        End Set
    End Property


    Dim _NumberRows As Integer = 5
    Public Property NumberRows As Integer
        Get
            Return _NumberRows
        End Get
        Set(value As Integer)
            If value <> _NumberRows Then
                _NumberRows = value
                NotifyPropertyChanged("NumberRows")
                If _TilePreferences IsNot Nothing Then
                    _TilePreferences.NumberRows = value
                End If
                UpdateFavouritesAsync()
                UpdateFavouriteItemSizes()
            End If
        End Set
    End Property

    Dim _FavouritesList As ObservableCollection(Of FavouriteItemViewModel)
    Public Property FavouritesList As ObservableCollection(Of FavouriteItemViewModel)
        Get
            Return _FavouritesList
        End Get
        Set(value As ObservableCollection(Of FavouriteItemViewModel))
            If _FavouritesList Is Nothing OrElse Not _FavouritesList.Equals(value) Then
                _FavouritesList = value
                NotifyPropertyChanged("FavouritesList")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Splits the items control's actual size evenly over the grid and takes one pixel off each
    ''' cell, never going below zero. For example, a 400×500 control with 4 columns and 5 rows gives
    ''' keys of 99×99.
    ''' </summary>
    Private Sub UpdateFavouriteItemSizes()
        Dim newSize As Size
        If FavouritesItemsControl IsNot Nothing Then
            newSize.Height = Math.Max(0, FavouritesItemsControl.ActualHeight / _NumberRows - 1)
            newSize.Width = Math.Max(0, FavouritesItemsControl.ActualWidth / _NumberColumns - 1)
            FavouriteItemSize = newSize
        End If
    End Sub

    Dim _FavouriteItemSize As Size
    Public Property FavouriteItemSize As Size
        Get
            Return _FavouriteItemSize
        End Get
        Private Set(value As Size)
            If Not _FavouriteItemSize.Equals(value) Then
                _FavouriteItemSize = value
                NotifyPropertyChanged("FavouriteItemSize")
            End If
        End Set
    End Property

    Private Sub View_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FavouritesSetView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Makes bindings in this view format numbers and dates with the thread's current culture
        ' instead of the WPF default language.
        Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub Ribbon_MouseUp(sender As Object, e As MouseButtonEventArgs)

        ' Marks a right-button release on the ribbon as handled so that it does not route any
        ' further.
        If e.ChangedButton = MouseButton.Right And e.ButtonState = MouseButtonState.Released Then
            e.Handled = True
        End If
    End Sub

    Private Sub View_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Try
            ' Takes keyboard focus on any click in the view. A failure to focus is ignored.
            Me.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FavouriteItemClick(sender As Object, e As RoutedEventArgs)
        ' Routes a button click through the mouse-up logic, using the FavouriteItemView that
        ' contains the element that was actually clicked.
        FavouriteItemMouseUp(HelperWpf.FindParent(Of FavouriteItemView)(e.OriginalSource), Nothing)
    End Sub
    Private Sub FavouriteItemMouseDown(sender As Object, e As MouseButtonEventArgs)
    End Sub

    ''' <summary>
    ''' In clear-key mode this empties the clicked slot. Otherwise it fires the key's favourite
    ''' through the model.
    ''' </summary>
    Private Async Sub FavouriteItemMouseUp(sender As Object, e As MouseButtonEventArgs)
        If _ViewModel IsNot Nothing Then
            Dim favView As FavouriteItemView = TryCast(sender, FavouriteItemView)
            If favView?.ViewModel IsNot Nothing Then
                If _InClearKeyMode Then
                    If _ViewModel?.CurrentSet IsNot Nothing Then
                        Dim curSet As FavouritesSet = _ViewModel.CurrentSet
                        ' Network sets are never cleared from here. For other set types, the slot
                        ' is emptied in memory and clear-key mode ends after a single key.
                        If curSet.SetType <> FavouritesTypeEnum.Network Then
                            Dim itemViewModel As FavouriteItemViewModel = favView.ViewModel
                            If itemViewModel IsNot Nothing Then
                                curSet.SetFavourite(itemViewModel.FavouriteIndex, Nothing)
                                InClearKeyMode = False

                                ' The in-memory change has already been made. Without edit
                                ' permission for a personal or shared set, the method returns
                                ' without saving to file. Set types not listed here always save.
                                Select Case curSet.SetType
                                    Case FavouritesTypeEnum.Personal
                                        If Not CurrentUser.MyriadPermissions.Favourites.CanEditPersonal Then Return
                                    Case FavouritesTypeEnum.Shared
                                        If Not CurrentUser.MyriadPermissions.Favourites.CanEditShared Then Return
                                End Select

                                curSet.SaveToFile()
                            End If
                        End If
                    End If
                Else
                    Await _ViewModel.FireFavouriteAsync(favView.ViewModel, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While True, the next key click empties that slot instead of firing it.
    ''' </summary>
    Dim _InClearKeyMode As Boolean = False
    Public Property InClearKeyMode As Boolean
        Get
            Return _InClearKeyMode
        End Get
        Set(value As Boolean)
            If Not _InClearKeyMode.Equals(value) Then
                _InClearKeyMode = value
                NotifyPropertyChanged("InClearKeyMode")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Deletes the set whose delete button was clicked, after confirmation. The event is marked
    ''' handled first so the click does not also select the set's list item.
    ''' </summary>
    Private Sub DeleteSet(sender As Object, e As RoutedEventArgs)
        e.Handled = True

        Dim btn As Button = TryCast(sender, Button)
        If btn IsNot Nothing AndAlso btn.DataContext IsNot Nothing Then
            Dim setItem As FavouritesSetListItem = TryCast(btn.DataContext, FavouritesSetListItem)
            If setItem IsNot Nothing Then
                ' Refuses to delete the last remaining personal or shared set. Network sets have
                ' no such check here.
                Select Case setItem.SetType
                    Case FavouritesTypeEnum.Personal
                        If ViewModel.PersonalSets.Items.Count <= 1 Then
                            System.Windows.MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotRemoveLastSetYouMustCreateNewSetFirstThenYouCanDeleteThisOneText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                            Return
                        End If
                    Case FavouritesTypeEnum.Shared
                        If ViewModel.SharedSets.Items.Count <= 1 Then
                            System.Windows.MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotRemoveLastSetYouMustCreateNewSetFirstThenYouCanDeleteThisOneText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                            Return
                        End If
                End Select

                ' The confirmation defaults to No, so pressing Enter keeps the set.
                If MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.FavouritesResources.AreYouSureYouWantToDeleteFavouriteSet0QuestionText, setItem.Title), MyriadDatabaseCore6.My.Resources.FavouritesResources.DeleteFavouriteSetText, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                    Dim res As BooleanResult = _ViewModel.DeleteSet(setItem.SetType, setItem.Filename, True)
                    ' In VB a Nothing string compares equal to "", so a result with no message, or
                    ' no result at all, shows nothing.
                    If res?.FailOrExceptionMessage > "" Then
                        MessageBox.Show(String.Format("{0}", res.FailOrExceptionMessage), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only decides the drag effect shown to the user; Drop applies the change. Dropping a key on
    ''' its own slot gives no effect. Holding Ctrl copies one key onto another, and a plain drag
    ''' moves it. Anything else is accepted as a copy only if it can be turned into a MediaItem.
    ''' </summary>
    Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
        If ReadOnlyMode Then dropInfo.NotHandled = True : Return

        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        Dim targetItem As FavouriteItemViewModel

        targetItem = TryCast(dropInfo.TargetItem, FavouriteItemViewModel)
        If targetItem Is Nothing Then
            dropInfo.NotHandled = True
        Else
            Dim draggedItem As FavouriteItemViewModel = TryCast(dropInfo.Data, FavouriteItemViewModel)
            If draggedItem IsNot Nothing Then


                If targetItem.FavouriteIndex = draggedItem.FavouriteIndex Then
                    dropInfo.Effects = DragDropEffects.None
                    Return
                End If

                If (dropInfo.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey Then
                    dropInfo.Effects = DragDropEffects.Copy
                Else
                    dropInfo.Effects = DragDropEffects.Move
                End If
            Else
                Dim mi As MediaItem = DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data)
                If mi Is Nothing Then
                    dropInfo.Effects = DragDropEffects.None
                Else
                    dropInfo.Effects = DragDropEffects.Copy
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rules as DragOver, then writes into the current set and saves it.
    ''' </summary>
    Public Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
        If ReadOnlyMode Then dropInfo.NotHandled = True : Return

        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        Dim targetItem As FavouriteItemViewModel
        targetItem = TryCast(dropInfo.TargetItem, FavouriteItemViewModel)
        If targetItem Is Nothing Then
            dropInfo.NotHandled = True
        Else
            Dim draggedItem As FavouriteItemViewModel = TryCast(dropInfo.Data, FavouriteItemViewModel)
            If draggedItem IsNot Nothing Then

                If targetItem.FavouriteIndex = draggedItem.FavouriteIndex Then
                    dropInfo.Effects = DragDropEffects.None
                    Return
                End If

                Dim curSet As FavouritesSet = _ViewModel.CurrentSet
                If (dropInfo.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey Then
                    dropInfo.Effects = DragDropEffects.Copy
                    ' A copy places the dragged media in the target slot and leaves the source
                    ' slot as it was.
                    curSet.SetFavourite(targetItem.FavouriteIndex, draggedItem.MediaItem)

                Else
                    dropInfo.Effects = DragDropEffects.Move
                    ' A move fills the target before clearing the source. The indices are known to
                    ' differ, so the target is not wiped.
                    curSet.SetFavourite(targetItem.FavouriteIndex, draggedItem.MediaItem)
                    curSet.SetFavourite(draggedItem.FavouriteIndex, Nothing)

                End If

                ' As with clearing a key, the set is changed in memory either way but saved to
                ' file only with the matching edit permission.
                Select Case curSet.SetType
                    Case FavouritesTypeEnum.Personal
                        If Not CurrentUser.MyriadPermissions.Favourites.CanEditPersonal Then Return
                    Case FavouritesTypeEnum.Shared
                        If Not CurrentUser.MyriadPermissions.Favourites.CanEditShared Then Return
                End Select

                curSet.SaveToFile()
            Else
                Dim mi As MediaItem = DbCoreUIShared.GetMediaItemFromObject(dropInfo.Data)
                If mi Is Nothing Then
                    dropInfo.Effects = DragDropEffects.None
                Else
                    Dim curSet As FavouritesSet = _ViewModel.CurrentSet
                    dropInfo.Effects = DragDropEffects.Copy
                    ' Stores DeepCopy of the dropped media rather than the dragged object itself.
                    curSet.SetFavourite(targetItem.FavouriteIndex, mi.DeepCopy)

                    Select Case curSet.SetType
                        Case FavouritesTypeEnum.Personal
                            If Not CurrentUser.MyriadPermissions.Favourites.CanEditPersonal Then Return
                        Case FavouritesTypeEnum.Shared
                            If Not CurrentUser.MyriadPermissions.Favourites.CanEditShared Then Return
                    End Select

                    curSet.SaveToFile()
                End If
            End If
        End If

    End Sub

    Dim _TilePreferences As New FavouritesTilePreferences
    Public Property TilePreferences As PreferencesBase Implements IViewTilePreferences.TilePreferences
        Get
            Return _TilePreferences
        End Get
        Set(value As PreferencesBase)
            ' The new object is stored before its values are copied into the view. The
            ' NumberColumns, NumberRows and SetListIsExpanded setters write back into
            ' _TilePreferences, so they write into the new preferences and not the old ones.
            If _TilePreferences Is Nothing OrElse Not _TilePreferences.Equals(value) Then
                _TilePreferences = value
                If _TilePreferences IsNot Nothing Then
                    With _TilePreferences
                        NumberColumns = .NumberColumns
                        NumberRows = .NumberRows
                        SetListIsExpanded = .SetListIsExpanded
                    End With
                End If
                NotifyPropertyChanged("TilePreferences")
                ' Also raised for FavouritesTilePreferences because that property reads the same
                ' field.
                NotifyPropertyChanged("FavouritesTilePreferences")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gives bindings the preferences with their favourites-specific type.
    ''' </summary>
    Public ReadOnly Property FavouritesTilePreferences As FavouritesTilePreferences
        Get
            Return _TilePreferences
        End Get
    End Property

    Public Sub ResetPreferences() Implements IViewTilePreferences.ResetPreferences
        ' Replaces the preferences with fresh defaults. Through the TilePreferences setter, this
        ' also resets the grid size and set-list expansion.
        TilePreferences = New FavouritesTilePreferences
    End Sub

    Public Function GetAllRibbonViews() As System.Collections.Generic.List(Of Telerik.Windows.Controls.RadRibbonView) Implements IViewRibbon.GetAllRibbonViews
        Return New List(Of RadRibbonView) From {trRibbonControl}
    End Function

    Dim _SetListIsExpanded As Boolean = True
    Public Property SetListIsExpanded As Boolean
        Get
            Return _SetListIsExpanded
        End Get
        Set(value As Boolean)
            If Not _SetListIsExpanded.Equals(value) Then
                _SetListIsExpanded = value
                ' Written through so that the expanded state is kept with the tile's preferences.
                If _TilePreferences IsNot Nothing Then
                    _TilePreferences.SetListIsExpanded = value
                End If
                NotifyPropertyChanged("SetListIsExpanded")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forces a layout pass first so that ActualWidth and ActualHeight are current before the key
    ''' sizes are recomputed from them.
    ''' </summary>
    Private Sub FavouritesItemsControl_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        UpdateLayout()
        UpdateFavouriteItemSizes()
    End Sub

End Class
