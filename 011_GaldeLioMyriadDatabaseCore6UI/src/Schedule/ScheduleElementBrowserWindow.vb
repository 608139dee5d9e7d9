' Shows a list of schedule elements of one chosen type for a station, with ribbon commands to add,
' edit, rename, set dates on, delete, restore, copy and import them. The constructor stores the
' database, station, user and element type. Assigning the database also hooks the schedule
' storage's change event, so a change to the browsed type reloads the list, and so does a
' tracklist change while rulesets are shown. The element type decides which information columns
' are shown and what their headers say when the window loads. A selection change re-queries every
' command whose CanExecute reads the selection, and unloading clears the database, which unhooks
' the storage event.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data


Namespace Schedule
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ScheduleElementBrowserWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged

    Public Shadows Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the given name. Callers pass property names as literal strings,
    ''' so renaming a property means updating those strings too, or bindings stop refreshing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Created during field initialisation with a reference to this window, before the constructor
    ''' body runs, and kept for the window's lifetime.
    ''' </summary>
    Private _WindowWatcher As WindowWatcher = New WindowWatcher(Me)

    Private ReadOnly _DirectoryDatabase As DirectoryDatabase
    Private ReadOnly _AppCallback As IAppCallback


    Private _StationInfo As StationInfo
    Public Property StationInfo As StationInfo
        Get
            Return _StationInfo
        End Get
        Set(value As StationInfo)
            ' The Is Nothing test keeps Equals from being called on a null field. It also means
            ' the first assignment always notifies, even when the value is Nothing.
            If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
                _StationInfo = value
                NotifyPropertyChanged("StationInfo")
            End If
        End Set
    End Property


    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                ' _ScheduleStorage is a WithEvents field, so assigning it moves the
                ' ScheduleElementChanged handler from the old storage to the new one. A Nothing
                ' database leaves no storage, and so no handler, attached.
                _ScheduleStorage = _MyriadDatabase?.ScheduleStorage
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Private WithEvents _ScheduleStorage As Storage

    ''' <summary>
    ''' Reloads when the changed element's type is the one being browsed, or when a tracklist
    ''' changes while rulesets are browsed. For example, browsing ScheduleRuleset and receiving
    ''' ScheduleTracklist refreshes, but browsing ScheduleEvent and receiving ScheduleTracklist does
    ''' not. The reference argument is not used, so the whole list reloads.
    ''' </summary>
    Private Sub _ScheduleStorage_ScheduleElementChanged(sender As Storage, elementType As Storage.ScheduleElementTypeEnum, reference As Integer) Handles _ScheduleStorage.ScheduleElementChanged
        If elementType = ScheduleElementType Or (elementType = Storage.ScheduleElementTypeEnum.ScheduleTracklist And ScheduleElementType = Storage.ScheduleElementTypeEnum.ScheduleRuleset) Then
            RefreshItemsAsync()
        End If
    End Sub

    Private _SchedulePlusFeaturesEnabled As Boolean
    ''' <summary>
    ''' Only the constructor sets this, through the private setter, so bindings can read it but not
    ''' change it.
    ''' </summary>
    Public Property SchedulePlusFeaturesEnabled As Boolean
        Get
            Return _SchedulePlusFeaturesEnabled
        End Get
        Private Set(value As Boolean)
            If Not _SchedulePlusFeaturesEnabled.Equals(value) Then
                _SchedulePlusFeaturesEnabled = value
                NotifyPropertyChanged("SchedulePlusFeaturesEnabled")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _ScheduleElementType As Storage.ScheduleElementTypeEnum
    Public Property ScheduleElementType As Storage.ScheduleElementTypeEnum
        Get
            Return _ScheduleElementType
        End Get
        Set(value As Storage.ScheduleElementTypeEnum)
            If Not _ScheduleElementType.Equals(value) Then
                _ScheduleElementType = value
                ' HasDefault, ShowSecondaryInformation and ShowTertiaryInformation are computed
                ' from this field, so their notifications are raised here as well. Without them,
                ' bindings to those properties would keep showing values for the old type.
                NotifyPropertyChanged("ScheduleElementType")
                NotifyPropertyChanged("HasDefault")
                NotifyPropertyChanged("ShowSecondaryInformation")
                NotifyPropertyChanged("ShowTertiaryInformation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only for track entries and events; every other element type reports False.
    ''' </summary>
    Public ReadOnly Property HasDefault As Boolean
        Get
            Select Case _ScheduleElementType
                Case Storage.ScheduleElementTypeEnum.ScheduleTrackEntry
                    Return True
                Case Storage.ScheduleElementTypeEnum.ScheduleEvent
                    Return True
                Case Else
                    Return False
            End Select

        End Get
    End Property


    ''' <summary>
    ''' Together with ShowTertiaryInformation this gives: tracklist shows tertiary only, ruleset
    ''' shows both, event shows secondary only, and track entry shows neither. Me_Loaded sets
    ''' headers only for the columns each type shows.
    ''' </summary>
    Public ReadOnly Property ShowSecondaryInformation As Boolean
        Get
            Select Case _ScheduleElementType
                Case Storage.ScheduleElementTypeEnum.ScheduleTracklist
                    Return False
                Case Storage.ScheduleElementTypeEnum.ScheduleRuleset
                    Return True
                Case Storage.ScheduleElementTypeEnum.ScheduleEvent
                    Return True
                Case Else
                    Return False
            End Select

        End Get
    End Property

    ''' <summary>
    ''' Tertiary column is shown for tracklists and rulesets, the two types whose tertiary header
    ''' Me_Loaded sets to the presenters text.
    ''' </summary>
    Public ReadOnly Property ShowTertiaryInformation As Boolean
        Get
            Select Case _ScheduleElementType
                Case Storage.ScheduleElementTypeEnum.ScheduleTracklist, Storage.ScheduleElementTypeEnum.ScheduleRuleset
                    Return True
                Case Else
                    Return False
            End Select

        End Get
    End Property

    Private _ShowDeletedItems As Boolean
    Public Property ShowDeletedItems As Boolean
        Get
            Return _ShowDeletedItems
        End Get
        Set(value As Boolean)
            If Not _ShowDeletedItems.Equals(value) Then
                _ShowDeletedItems = value
                NotifyPropertyChanged("ShowDeletedItems")
            End If
        End Set
    End Property


    Private _AllItems As ObservableCollection(Of IScheduleElement)
    Public Property AllItems As ObservableCollection(Of IScheduleElement)
        Get
            Return _AllItems
        End Get
        Set(value As ObservableCollection(Of IScheduleElement))
            ' Replacing the collection notifies bindings. Adding or removing items within the same
            ' collection is reported by ObservableCollection itself, so no call is needed here for
            ' that.
            If _AllItems Is Nothing OrElse Not _AllItems.Equals(value) Then
                _AllItems = value
                NotifyPropertyChanged("AllItems")
            End If
        End Set
    End Property


    Private _SelectedItem As IScheduleElement
    Public Property SelectedItem As IScheduleElement
        Get
            Return _SelectedItem
        End Get
        Set(value As IScheduleElement)
            ' This test also passes when both the old and new value are Nothing, so the command
            ' re-queries still run in that case.
            If _SelectedItem Is Nothing OrElse Not _SelectedItem.Equals(value) Then
                _SelectedItem = value

                ' Each of these commands' CanExecute reads SelectedItem, so each is re-queried
                ' here. Without these calls, buttons would keep the enabled state of the previous
                ' selection. The commands are field initialisers, so they already exist before any
                ' selection is set.
                EditItemCommand.RaiseCanExecuteChanged()
                RenameItemCommand.RaiseCanExecuteChanged()
                SetDatesCommand.RaiseCanExecuteChanged()
                ResetDatesCommand.RaiseCanExecuteChanged()
                DeleteItemCommand.RaiseCanExecuteChanged()
                RestoreItemCommand.RaiseCanExecuteChanged()
                CopyItemCommand.RaiseCanExecuteChanged()
                MergeClockRulesFromAutoTrackCommand.RaiseCanExecuteChanged()
                NotifyPropertyChanged("SelectedItem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent runs first so the named elements exist. Values are then assigned through
    ''' their properties where one exists, so the change notifications and the storage wiring both
    ''' happen. ScheduleElementType is set last.
    ''' </summary>
    Public Sub New(database As MyriadDatabase, stationInfo As StationInfo, currentUser As MyriadUser, schedulePlusEnabled As Boolean, directoryDatabase As Directory6.DirectoryDatabase, appcallBack As IAppCallback, elementType As Storage.ScheduleElementTypeEnum)
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _AppCallback = appcallBack
        ' Goes through the property, not the field, so _ScheduleStorage is assigned and its change
        ' event is hooked.
        Me.MyriadDatabase = database
        _DirectoryDatabase = directoryDatabase
        Me.StationInfo = stationInfo
        ' The only place this private setter is used.
        SchedulePlusFeaturesEnabled = schedulePlusEnabled
        Me.CurrentUser = currentUser
        ScheduleElementType = elementType
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook is applied only when the current Telerik theme is dark; nothing is
        ' hooked otherwise.
        If TelerikMethods.Current.IsDarkTheme = True Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub Me_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Culture is applied before the column headers are set and before items load.
        HelperWpf.SetFrameworkElementCulture(Me)
        ' Headers are set only for the columns that ShowSecondaryInformation and
        ' ShowTertiaryInformation make visible for the type. Track entries show neither column, so
        ' their case leaves both headers untouched.
        Select Case _ScheduleElementType
            Case Storage.ScheduleElementTypeEnum.ScheduleEvent
                Me.SecondaryInformationColumn.Header = Localisation.My.Resources.DateTimeResources.DateRangeText
            Case Storage.ScheduleElementTypeEnum.ScheduleTracklist
                Me.TertiaryInformationColumn.Header = My.Resources.DatabaseResources.TitlePresentersWithBracketsText
            Case Storage.ScheduleElementTypeEnum.ScheduleRuleset
                Me.SecondaryInformationColumn.Header = My.Resources.RuleResources.StationRulesText
                Me.TertiaryInformationColumn.Header = My.Resources.DatabaseResources.TitlePresentersWithBracketsText
            Case Storage.ScheduleElementTypeEnum.ScheduleTrackEntry
        End Select
        ' First load of the list. Later reloads come from the storage change handler and
        ' RefreshItemsCommand.
        RefreshItemsAsync()
    End Sub

    Private Sub ScheduleElementBrowserWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub ScheduleElementBrowserWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Clearing the database through the property also sets _ScheduleStorage to Nothing. That
        ' detaches the ScheduleElementChanged handler, so storage changes no longer reload this
        ' window's list.
        Me.MyriadDatabase = Nothing
    End Sub

    ''' <summary>
    ''' The command and the change handler share RefreshItemsAsync. CanRefreshItems always returns
    ''' True, so the command is always enabled.
    ''' </summary>
    Private ReadOnly _RefreshItemsCommand As New Prism.Commands.DelegateCommand(AddressOf RefreshItemsAsync, AddressOf CanRefreshItems)
    Public ReadOnly Property RefreshItemsCommand As Prism.Commands.DelegateCommand
        Get
            Return _RefreshItemsCommand
        End Get
    End Property

    Private Function CanRefreshItems() As Boolean
        Return True
    End Function

    Private ReadOnly _AddItemCommand As New Prism.Commands.DelegateCommand(AddressOf NewItem, AddressOf CanNewItem)
    Public ReadOnly Property AddItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _AddItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Adding needs no selection, so this always returns True.
    ''' </summary>
    Private Function CanNewItem() As Boolean
        Return True
    End Function

    Private _EditItemMethodDelegate As EditItemMethod
    ''' <summary>
    ''' Assigned through the public setter, with no change notification. EditItem passes it this
    ''' window, the station and the selected element.
    ''' </summary>
    Public Property EditItemMethodDelegate As EditItemMethod
        Get
            Return _EditItemMethodDelegate
        End Get
        Set(value As EditItemMethod)
            _EditItemMethodDelegate = value
        End Set
    End Property

    Private ReadOnly _EditItemCommand As New Prism.Commands.DelegateCommand(AddressOf EditItem, AddressOf CanEditItem)
    Public ReadOnly Property EditItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _EditItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Deleted items still enable Edit. EditItem rejects them at run time with a message pointing
    ''' the user to restore or copy them.
    ''' </summary>
    Private Function CanEditItem() As Boolean
        Return SelectedItem IsNot Nothing
    End Function

    Private Sub EditItem()
        ' Needed even though CanEditItem checks the selection, because the grid double-click calls
        ' EditItem directly without going through the command.
        If SelectedItem Is Nothing Then
            Return
        End If
        If SelectedItem.IsDeleted Then
            MessageBox.Show(My.Resources.DatabaseResources.YouCannotOpenDeletedItemsYouNeedToRestoreThemFirstOrCreateCopyThemText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        ' The null-conditional call turns an unassigned delegate into a no-op.
        EditItemMethodDelegate?.Invoke(Me, StationInfo, SelectedItem)
    End Sub


    Private ReadOnly _RenameItemCommand As New Prism.Commands.DelegateCommand(AddressOf RenameItemAsync, AddressOf CanRenameItem)
    Public ReadOnly Property RenameItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _RenameItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Any selection enables rename, including a deleted item.
    ''' </summary>
    Private Function CanRenameItem() As Boolean
        If SelectedItem Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Private ReadOnly _SetDatesCommand As New Prism.Commands.DelegateCommand(AddressOf SetDatesItemAsync, AddressOf CanSetDatesItem)
    Public ReadOnly Property SetDatesCommand As Prism.Commands.DelegateCommand
        Get
            Return _SetDatesCommand
        End Get
    End Property

    ''' <summary>
    ''' Set and reset dates both need a selection whose HasDateRange is True. Items without a date
    ''' range leave both commands disabled.
    ''' </summary>
    Private Function CanSetDatesItem() As Boolean
        If SelectedItem Is Nothing Then
            Return False
        Else
            Return SelectedItem.HasDateRange
        End If
    End Function

    Private ReadOnly _ResetDatesCommand As New Prism.Commands.DelegateCommand(AddressOf ResetDatesAsync, AddressOf CanResetDates)
    Public ReadOnly Property ResetDatesCommand As Prism.Commands.DelegateCommand
        Get
            Return _ResetDatesCommand
        End Get
    End Property

    Private Function CanResetDates() As Boolean
        If SelectedItem Is Nothing Then
            Return False
        Else
            Return SelectedItem.HasDateRange
        End If
    End Function

    Private ReadOnly _DeleteItemCommand As New Prism.Commands.DelegateCommand(AddressOf DeleteItemAsync, AddressOf CanDeleteItem)
    Public ReadOnly Property DeleteItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _DeleteItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Delete and restore are complementary. With an item selected, exactly one is enabled: delete
    ''' for live items and restore for deleted ones. With nothing selected, both are disabled.
    ''' </summary>
    Private Function CanDeleteItem() As Boolean
        If SelectedItem Is Nothing Then
            Return False
        Else
            Return Not SelectedItem.IsDeleted
        End If
    End Function

    Private ReadOnly _RestoreItemCommand As New Prism.Commands.DelegateCommand(AddressOf RestoreItemAsync, AddressOf CanRestoreItem)
    Public ReadOnly Property RestoreItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _RestoreItemCommand
        End Get
    End Property

    Private Function CanRestoreItem() As Boolean
        If SelectedItem Is Nothing Then
            Return False
        Else
            Return SelectedItem.IsDeleted
        End If
    End Function

    Private ReadOnly _CopyItemCommand As New Prism.Commands.DelegateCommand(AddressOf CopyItemAsync, AddressOf CanCopyItem)
    Public ReadOnly Property CopyItemCommand As Prism.Commands.DelegateCommand
        Get
            Return _CopyItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Copy is allowed for deleted items too, which matches the message EditItem shows suggesting a
    ''' copy.
    ''' </summary>
    Private Function CanCopyItem() As Boolean
        Return SelectedItem IsNot Nothing
    End Function

    Private ReadOnly _ImportGlobalRulesFromAutoTrackCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteImportGlobalRulesFromAutoTrackAsync, AddressOf CanExecuteImportGlobalRulesFromAutoTrack)
    Public ReadOnly Property ImportGlobalRulesFromAutoTrackCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportGlobalRulesFromAutoTrackCommand
        End Get
    End Property

    ''' <summary>
    ''' The import commands need no selection, so their CanExecute always returns True, and the
    ''' SelectedItem setter does not re-query them.
    ''' </summary>
    Private Function CanExecuteImportGlobalRulesFromAutoTrack() As Boolean
        Return True
    End Function

    Private ReadOnly _ImportClockRulesFromAutoTrackCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteImportClockRulesFromAutoTrackAsync, AddressOf CanExecuteImportClockRulesFromAutoTrack)
    Public ReadOnly Property ImportClockRulesFromAutoTrackCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportClockRulesFromAutoTrackCommand
        End Get
    End Property

    Private Function CanExecuteImportClockRulesFromAutoTrack() As Boolean
        Return True
    End Function

    Private ReadOnly _MergeClockRulesFromAutoTrackCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteMergeClockRulesFromAutoTrackAsync, AddressOf CanExecuteMergeClockRulesFromAutoTrack)
    Public ReadOnly Property MergeClockRulesFromAutoTrackCommand As Prism.Commands.DelegateCommand
        Get
            Return _MergeClockRulesFromAutoTrackCommand
        End Get
    End Property

    ''' <summary>
    ''' Unlike the import commands, merge needs a selection, so the SelectedItem setter re-queries
    ''' it.
    ''' </summary>
    Private Function CanExecuteMergeClockRulesFromAutoTrack() As Boolean
        Return SelectedItem IsNot Nothing
    End Function

    Private ReadOnly _ImportClockAndGlobalRulesFromAutoTrackCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteImportClockAndGlobalRulesFromAutoTrackAsync, AddressOf CanExecuteImportClockAndGlobalRulesFromAutoTrack)
    Public ReadOnly Property ImportClockAndGlobalRulesFromAutoTrackCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportClockAndGlobalRulesFromAutoTrackCommand
        End Get
    End Property

    Private Function CanExecuteImportClockAndGlobalRulesFromAutoTrack() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Built without a CanExecute delegate, so Prism treats it as always executable.
    ''' </summary>
    Private ReadOnly _ImportClocksFromIxdeLinCommand As New Prism.Commands.DelegateCommand(AddressOf ImportClocksFromIxdeLin)
    Public ReadOnly Property ImportClocksFromIxdeLinCommand As Prism.Commands.DelegateCommand
        Get
            Return _ImportClocksFromIxdeLinCommand
        End Get
    End Property

    ''' <summary>
    ''' Double-click goes straight to EditItem, which does its own selection and deleted checks.
    ''' </summary>
    Private Sub ItemsGridView_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles ItemsGridView.MouseDoubleClick
        EditItem()
    End Sub

    ''' <summary>
    ''' These are the window's named elements. WithEvents on ItemsGridView lets the double-click
    ''' handler use a Handles clause, and the two information columns get their headers in
    ''' Me_Loaded.
    ''' </summary>
    Friend WithEvents ThisBrowserWindow As ScheduleElementBrowserWindow
    Friend WithEvents RibbonControl As Telerik.Windows.Controls.RadRibbonView
    Friend WithEvents TrResultsTab As Telerik.Windows.Controls.RadRibbonTab
    Friend WithEvents ItemsGroup As Telerik.Windows.Controls.RadRibbonGroup
    Friend WithEvents OptionsGroup As Telerik.Windows.Controls.RadRibbonGroup
    Friend WithEvents ListGroup As Telerik.Windows.Controls.RadRibbonGroup
    Friend WithEvents TrImportTab As Telerik.Windows.Controls.RadRibbonTab
    Friend WithEvents TrImportGroup As Telerik.Windows.Controls.RadRibbonGroup
    Friend WithEvents TrImportIxdeLinGroup As Telerik.Windows.Controls.RadRibbonGroup
    Friend WithEvents ItemsGridView As Telerik.Windows.Controls.RadGridView
    Friend WithEvents NameColumn As Telerik.Windows.Controls.GridViewDataColumn
    Friend WithEvents SecondaryInformationColumn As Telerik.Windows.Controls.GridViewDataColumn
    Friend WithEvents TertiaryInformationColumn As Telerik.Windows.Controls.GridViewDataColumn
End Class
End Namespace
