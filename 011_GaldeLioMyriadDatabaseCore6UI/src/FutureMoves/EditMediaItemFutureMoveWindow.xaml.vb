' A WPF dialog that edits one media item's future move: the station it applies to, its triggers (a
' move date, a play count, or both), and the station attributes to add to or remove from the item.
' The caller builds it with a database and media item, then awaits LoadMediaItemFutureMovesAsync,
' which reads the stations and attributes, fills the bindable properties from the move and only
' then stores the move in FutureMove. The add buttons and OK dereference FutureMove, so loading
' has to succeed before the user reaches them. After loading, edits to the triggers and the
' selected station are written straight into the move. The two attribute lists stay in observable
' collections until OK converts them into the move's settings and writes the move to the database.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6

Namespace FutureMoves
Public Class EditMediaItemFutureMoveWindow

Implements INotifyPropertyChanged
''' <summary>
''' Receives UserClickedOk or UserClickedCancel when the dialog is closed by its OK or Cancel
''' button.
''' </summary>
Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

''' <summary>
''' Bindings match on propName, so each setter passes its own property name as a literal.
''' </summary>
Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
End Sub

Private _MyriadDatabase As MyriadDatabase
Public Property MyriadDatabase() As MyriadDatabase
  Get
    Return _MyriadDatabase
  End Get
  Set(ByVal Value As MyriadDatabase)
    ' Notifies only when the value changes. While the stored value is Nothing, any assignment is
    ' taken and raises the event, even another Nothing.
    If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(Value) Then
      _MyriadDatabase = Value
      NotifyPropertyChanged("MyriadDatabase")
    End If
  End Set
End Property

Private _MediaItem As MediaItem
Public Property MediaItem() As MediaItem
  Get
    Return _MediaItem
  End Get
  Set(ByVal Value As MediaItem)
    If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(Value) Then
      _MediaItem = Value
      NotifyPropertyChanged("MediaItem")
    End If
  End Set
End Property

Private _FutureMove As MediaItemFutureMove
Public Property FutureMove() As MediaItemFutureMove
  Get
    Return _FutureMove
  End Get
  Set(ByVal Value As MediaItemFutureMove)
    If _FutureMove Is Nothing OrElse Not _FutureMove.Equals(Value) Then
      _FutureMove = Value
      NotifyPropertyChanged("FutureMove")
    End If
  End Set
End Property

Private _UseMoveDate As Boolean
''' <summary>
''' Like the other trigger setters, this pushes the new value into the move through
''' UpdateMoveTriggers before notifying bindings.
''' </summary>
Public Property UseMoveDate() As Boolean
  Get
    Return _UseMoveDate
  End Get
  Set(ByVal Value As Boolean)
    If Not _UseMoveDate.Equals(Value) Then
      _UseMoveDate = Value
      UpdateMoveTriggers()
      NotifyPropertyChanged("UseMoveDate")
    End If
  End Set
End Property

''' <summary>
''' Rewrites both triggers on the move from the four trigger properties whenever any of them
''' changes. It is skipped while loading, so that the load can set the properties one by one without
''' half-writing the move. A disabled trigger is stored as Nothing.
''' </summary>
Private Sub UpdateMoveTriggers()
  If _IsLoading = False AndAlso _FutureMove IsNot Nothing Then
    If _UseMoveDate Then
      ' Only the day is kept: its local midnight is converted to UTC. For example, on a machine at
      ' UTC+2, choosing 10 June stores 9 June 22:00 UTC.
      _FutureMove.MoveDateTimeUtc = MoveDateLocal.Date.ToUniversalTime
    Else
      _FutureMove.MoveDateTimeUtc = Nothing
    End If

    If _UseMovePlays Then
      _FutureMove.MovePlays = MovePlays
    Else
      _FutureMove.MovePlays = Nothing
    End If
  End If
End Sub

Private _MoveDateLocal As Date
Public Property MoveDateLocal() As Date
  Get
    Return _MoveDateLocal
  End Get
  Set(ByVal Value As Date)
    If Not _MoveDateLocal.Equals(Value) Then
      _MoveDateLocal = Value
      UpdateMoveTriggers()
      NotifyPropertyChanged("MoveDateLocal")
    End If
  End Set
End Property

Private _UseMovePlays As Boolean
Public Property UseMovePlays() As Boolean
  Get
    Return _UseMovePlays
  End Get
  Set(ByVal Value As Boolean)
    If Not _UseMovePlays.Equals(Value) Then
      _UseMovePlays = Value
      UpdateMoveTriggers()
      NotifyPropertyChanged("UseMovePlays")
    End If
  End Set
End Property

Private _MovePlays As Integer
Public Property MovePlays() As Integer
  Get
    Return _MovePlays
  End Get
  Set(ByVal Value As Integer)
    If Not _MovePlays.Equals(Value) Then
      _MovePlays = Value
      UpdateMoveTriggers()
      NotifyPropertyChanged("MovePlays")
    End If
  End Set
End Property

''' <summary>
''' True only while LoadMediaItemFutureMovesAsync is filling properties, to suppress write-back in
''' UpdateMoveTriggers.
''' </summary>
Private _IsLoading As Boolean

''' <summary>
''' mediaItem must not be Nothing, because the title reads its Summary.
''' </summary>
Public Sub New(ByVal database As MyriadDatabase, ByVal mediaItem As MediaItem)
  ' This call is required by the designer.
  InitializeComponent()

  ' Add any initialization after the InitializeComponent() call.
  MyriadDatabase = database
  Me.MediaItem = mediaItem
  Title = String.Format(My.Resources.DatabaseResources.EditFutureMoveForValueText, Me.MediaItem.Summary)
End Sub

''' <summary>
''' The background hook is applied only under the dark theme.
''' </summary>
Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
  If TelerikMethods.Current.IsDarkTheme = True Then
    BackgroundColourManager.HookWindowForBackground(Me)
  End If
End Sub


Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
  HelperWpf.SetFrameworkElementCulture(Me)
  HelperWpf.RemoveWindowControlBoxes(Me)
End Sub
''' <summary>
''' Every station attribute, read by ReadAllStationsAndAttributesAsync. The load uses it to map each
''' stored ItemAttribute back to a StationAttribute instance for the lists.
''' </summary>
Private _AllStationsAttributes As List(Of StationAttribute)
Private _Stations As List(Of StationInfoViewModel)
Public Property Stations() As List(Of StationInfoViewModel)
  Get
    Return _Stations
  End Get
  Set(ByVal Value As List(Of StationInfoViewModel))
    If _Stations Is Nothing OrElse Not _Stations.Equals(Value) Then
      _Stations = Value
      NotifyPropertyChanged("Stations")
    End If
  End Set
End Property

Private _SelectedStation As StationInfoViewModel
Public Property SelectedStation() As StationInfoViewModel
  Get
    Return _SelectedStation
  End Get
  Set(ByVal Value As StationInfoViewModel)
    ' Each non-null selection copies its StationId into the move. Selecting Nothing leaves the
    ' move's station unchanged.
    If _SelectedStation Is Nothing OrElse Not _SelectedStation.Equals(Value) Then
      _SelectedStation = Value
      If _SelectedStation IsNot Nothing AndAlso FutureMove IsNot Nothing Then
        FutureMove.StationId = _SelectedStation.Model.StationId
      End If
      NotifyPropertyChanged("SelectedStation")
    End If
  End Set
End Property

''' <summary>
''' Observable so that adds and removals refresh the bound list without reassigning the property.
''' </summary>
Private _AttributesToAdd As New ObjectModel.ObservableCollection(Of StationAttribute)
Public Property AttributesToAdd() As ObjectModel.ObservableCollection(Of StationAttribute)
  Get
    Return _AttributesToAdd
  End Get
  Set(ByVal Value As ObjectModel.ObservableCollection(Of StationAttribute))
    If _AttributesToAdd Is Nothing OrElse Not _AttributesToAdd.Equals(Value) Then
      _AttributesToAdd = Value
      NotifyPropertyChanged("AttributesToAdd")
    End If
  End Set
End Property

''' <summary>
''' Two limits apply. A picked attribute may not match one already listed by both type and number.
''' Per type, Station allows two entries, Unformatted is unlimited, and every other type allows one.
''' Types already at their cap are passed to the picker in attributeTypes. For example, with one
''' Station entry listed, Station is not passed and a second may be added, while a third hits the
''' count check of 2.
''' </summary>
Private Sub AddNewAttributeToAddButton_Click(sender As Object, e As RoutedEventArgs) Handles AddNewAttributeToAddButton.Click
  Dim stationId As Integer = FutureMove.StationId
  ' The picker is given the attributes id of the move's current station.
  Dim attributesId As Integer = MyriadDatabase.GetStationAttributesId(stationId)

  Dim attributeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum) = (From a In AttributesToAdd
                                             Where a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Station AndAlso a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Unformatted
                                             Select a.AttributeType).ToList

  If AttributesToAdd.Where(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Station).Count >= 2 Then
    attributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Station)
  End If

  Dim attributeWindow As New SelectStationAttributeWindow(MyriadDatabase, MediaItem.ItemType, Nothing, attributesId, Nothing, attributeTypes) With {.Owner = Window.GetWindow(Me)}
  Dim result = attributeWindow.ShowDialog
  ' ShowDialog returns a nullable Boolean, and Nothing is treated like Cancel.
  If result.GetValueOrDefault Then
    Dim attribute = attributeWindow.SelectedAttribute
    If attribute IsNot Nothing Then
      If AttributesToAdd.Any(Function(a) a.AttributeType = attribute.AttributeType AndAlso a.AttributeNumber = attribute.AttributeNumber) = True Then
        MessageBox.Show(String.Format(My.Resources.DatabaseResources.ValueAlreadyInListAttributesToAddToThisItemText, attribute.Description), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If

      ' Unformatted attributes skip the cap. They are still subject to the duplicate check above.
      If attribute.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Unformatted Then
        Dim maxCount As Integer = If(attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Station, 2, 1)
        If AttributesToAdd.Where(Function(a) a.AttributeType = attribute.AttributeType).Count = maxCount Then
          MessageBox.Show(String.Format(My.Resources.DatabaseResources.YouCannotAddAnyMoreAttributesToAddToItemText, attribute.AttributeType), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
      End If

      AttributesToAdd.Add(attribute)
    End If
  End If
End Sub

''' <summary>
''' The clicked button's DataContext is expected to be its row's StationAttribute. Any other sender
''' or context is ignored.
''' </summary>
Private Sub RemoveAttributeToAddButton_Click(sender As Object, e As RoutedEventArgs)
  Dim clickedButton = TryCast(sender, Button)
  If clickedButton IsNot Nothing Then
    Dim attribute = TryCast(clickedButton.DataContext, StationAttribute)
    If attribute IsNot Nothing Then
      Try
        AttributesToAdd.Remove(attribute)
      Catch ex As Exception
        ' ERROR
      End Try
    End If
  End If
End Sub

Private _AttributesToRemove As New ObjectModel.ObservableCollection(Of StationAttribute)
Public Property AttributesToRemove() As ObjectModel.ObservableCollection(Of StationAttribute)
  Get
    Return _AttributesToRemove
  End Get
  Set(ByVal Value As ObjectModel.ObservableCollection(Of StationAttribute))
    If _AttributesToRemove Is Nothing OrElse Not _AttributesToRemove.Equals(Value) Then
      _AttributesToRemove = Value
      NotifyPropertyChanged("AttributesToRemove")
    End If
  End Set
End Property

''' <summary>
''' Follows the same duplicate and per-type rules as the add list. The picker gets an extra True
''' argument, and the messages refer to removal.
''' </summary>
Private Sub AddNewAttributeToRemoveButton_Click(sender As Object, e As RoutedEventArgs) Handles AddNewAttributeToRemoveButton.Click
  Dim stationId As Integer = FutureMove.StationId
  Dim attributesId As Integer = MyriadDatabase.GetStationAttributesId(stationId)

  Dim attributeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum) = (From a In AttributesToRemove
                                             Where a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Station AndAlso a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Unformatted
                                             Select a.AttributeType).ToList

  If AttributesToRemove.Where(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Station).Count >= 2 Then
    attributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Station)
  End If

  Dim attributeWindow As New SelectStationAttributeWindow(MyriadDatabase, MediaItem.ItemType, Nothing, attributesId, Nothing, attributeTypes, True) With {.Owner = Window.GetWindow(Me)}
  Dim result = attributeWindow.ShowDialog
  If result.GetValueOrDefault Then
    Dim attribute = attributeWindow.SelectedAttribute
    If attribute IsNot Nothing Then
      If AttributesToRemove.Any(Function(a) a.AttributeType = attribute.AttributeType AndAlso a.AttributeNumber = attribute.AttributeNumber) = True Then
        MessageBox.Show(String.Format(My.Resources.DatabaseResources.ValueAlreadyInListAttributesToRemoveFromThisItemText, attribute.Description), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If

      If attribute.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Unformatted Then
        Dim maxCount As Integer = If(attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Station, 2, 1)
        If AttributesToRemove.Where(Function(a) a.AttributeType = attribute.AttributeType).Count = maxCount Then
          MessageBox.Show(String.Format(My.Resources.DatabaseResources.YouCannotAddAnyMoreAttributesToRemoveFromItemText, attribute.AttributeType), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
          Exit Sub
        End If
      End If

      AttributesToRemove.Add(attribute)
    End If
  End If
End Sub

Private Sub RemoveAttributeToRemoveButton_Click(sender As Object, e As RoutedEventArgs)
  Dim clickedButton = TryCast(sender, Button)
  If clickedButton IsNot Nothing Then
    Dim attribute = TryCast(clickedButton.DataContext, StationAttribute)
    If attribute IsNot Nothing Then
      Try
        AttributesToRemove.Remove(attribute)
      Catch ex As Exception
        ' ERROR
      End Try
    End If
  End If
End Sub

''' <summary>
''' Returns False without touching anything when either the media item or the move is missing. The
''' order matters: stations and attributes are read first, properties are filled while _IsLoading is
''' set, and FutureMove is assigned last.
''' </summary>
Public Async Function LoadMediaItemFutureMovesAsync(ByVal futureMove As MediaItemFutureMove) As Task(Of Boolean)
  If MediaItem Is Nothing OrElse futureMove Is Nothing Then Return False
  _IsLoading = True

  Await ReadAllStationsAndAttributesAsync(False)

  ' Guarantees the settings object and both lists exist, so the loops below and the OK handler can
  ' use them.
  If futureMove.Settings Is Nothing Then
    futureMove.Settings = New MediaItemFutureMoveSettings
  End If
  If futureMove.Settings.AttributesToRemove Is Nothing Then
    futureMove.Settings.AttributesToRemove = New List(Of ItemAttribute)
  End If
  If futureMove.Settings.AttributesToAdd Is Nothing Then
    futureMove.Settings.AttributesToAdd = New List(Of ItemAttribute)
  End If

  ' Set before MoveDateLocal. Because _IsLoading is True, neither write reaches the move.
  UseMoveDate = futureMove.MoveDateTimeUtc.HasValue
  If futureMove.MoveDateTimeUtc.HasValue Then
    MoveDateLocal = futureMove.MoveDateTimeUtc.Value.ToLocalTime()
  Else
    ' With no stored date, the picker defaults to today plus 14 days. For example, opening the
    ' dialog on 1 March shows 15 March if the date trigger is switched on.
    MoveDateLocal = Date.Now.Date.AddDays(14)
  End If

  UseMovePlays = futureMove.MovePlays.HasValue
  ' With no stored play count, the editor shows 1.
  MovePlays = If(futureMove.MovePlays.HasValue, futureMove.MovePlays.Value, 1)

  If HasItems(futureMove.Settings.AttributesToRemove) Then
    For Each removeAttribute In futureMove.Settings.AttributesToRemove
      ' Entries with number -1 are not looked up. A StationAttribute is built directly from the
      ' stored values, so these entries survive even without a matching attribute.
      If removeAttribute.AttributeNumber = -1 Then
        AttributesToRemove.Add(New StationAttribute(removeAttribute.StationId, MediaItem.ItemType, removeAttribute.AttributeType, removeAttribute.AttributeNumber, ""))
      Else
        ' Matched on item type, station, type and number. Entries with no match are dropped
        ' silently, so they are gone from the move if the dialog is then saved.
        Dim attribute As StationAttribute = _AllStationsAttributes.FirstOrDefault(Function(a) a.ItemType = MediaItem.ItemType AndAlso a.StationId = removeAttribute.StationId AndAlso a.AttributeType = removeAttribute.AttributeType AndAlso a.AttributeNumber = removeAttribute.AttributeNumber)
        If attribute IsNot Nothing Then
          AttributesToRemove.Add(attribute)
        End If
      End If
    Next
  End If

  If HasItems(futureMove.Settings.AttributesToAdd) Then
    For Each addAttribute In futureMove.Settings.AttributesToAdd
      ' The add list has no -1 case, so any stored entry without an exact match in the read
      ' attributes is dropped.
      Dim attribute As StationAttribute = _AllStationsAttributes.FirstOrDefault(Function(a) a.ItemType = MediaItem.ItemType AndAlso a.StationId = addAttribute.StationId AndAlso a.AttributeType = addAttribute.AttributeType AndAlso a.AttributeNumber = addAttribute.AttributeNumber)
      If attribute IsNot Nothing Then
        AttributesToAdd.Add(attribute)
      End If
    Next
  End If

  ' Assigned only after the properties are filled. The station is then selected by id, which
  ' writes the same id back. With no matching station the selection stays Nothing, and OK will
  ' refuse to save.
  Me.FutureMove = futureMove
  SelectedStation = Stations?.FirstOrDefault(Function(model) model.Model.StationId = Me.FutureMove.StationId)
  _IsLoading = False
  Return True
End Function

''' <summary>
''' Reloads the station list and clears the selection, so callers must select again afterwards, as
''' the load does. If the station read returns Nothing, Stations and the selection are left as they
''' were.
''' </summary>
Public Async Function ReadAllStationsAndAttributesAsync(ByVal silentMode As Boolean) As Task
  _AllStationsAttributes = MyriadDatabase.ReadStationAttributes(-1, CType(-1, MediaItemTypes), CType(-1, AttributeTypeInfo.AttributesTypeEnum), False)
  Dim stationInfos As List(Of StationInfo) = Await MyriadDatabase.ReadAllFeaturesEnabledStationsAsync(StationInfo.StationTypeEnum.Station, EnablerCodeFeaturesFlags.FutureMoves, silentMode)
  If stationInfos IsNot Nothing Then
    ' Only Station and UserProfile entries are kept.
    stationInfos = stationInfos.Where(Function(s) s.StationType = StationInfo.StationTypeEnum.Station OrElse s.StationType = StationInfo.StationTypeEnum.UserProfile).ToList

    If MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes = False Then
      ' With per-station attributes disabled, only the first remaining station is offered.
      stationInfos = stationInfos.Take(1).ToList
    End If

    ' Keeps every nonzero station id, and keeps station 0 only when it has no parent.
    stationInfos = stationInfos.Where(Function(s) s.StationId <> 0 OrElse s.ParentStationId Is Nothing).ToList

    Dim stationViewModels As New List(Of StationInfoViewModel)
    stationViewModels.AddRange(stationInfos.Select(Function(i) New StationInfoViewModel With {.Model = i, .StationLogoFilename = _MyriadDatabase.GetStationLogoFilename(i.StationId)}))

    For Each stationVm In stationViewModels
      ' The enabler codes are read one station at a time, each awaited before the next.
      stationVm.EnablerCodeInfo = Await MyriadDatabase.ReadStationEnablerCodeAsync(stationVm.Model.StationId, False, False, True)
    Next

    Stations = stationViewModels
    SelectedStation = Nothing
  End If
End Function

''' <summary>
''' Checks run in order: station, at least one trigger, description, past date, and at least one
''' attribute. Each failure shows a message and leaves the dialog open with the user's edits intact.
''' </summary>
Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
  If SelectedStation Is Nothing Then
    MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectStationForThisFutureMoveText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    Exit Sub
  End If

  If UseMoveDate = False AndAlso UseMovePlays = False Then
    MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectAtLeastOneMoveTriggerDateOrPlaysText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    Exit Sub
  End If

  If String.IsNullOrWhiteSpace(FutureMove.Description) Then
    MessageBox.Show(My.Resources.DatabaseResources.YouMustEnterDescriptionForThisFutureMoveText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    Exit Sub
  End If

  ' Compares the full DateTime with now, so choosing today (midnight) always counts as past and
  ' asks for confirmation, with No as the default.
  If UseMoveDate AndAlso MoveDateLocal <= Date.Now Then
    If MessageBox.Show(My.Resources.DatabaseResources.MoveDateInPastAreYouSureYouWantToContinueQuestionText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
      Exit Sub
    End If
  End If

  If FutureMove.Settings Is Nothing Then
    FutureMove.Settings = New MediaItemFutureMoveSettings
  End If
  ' Both settings lists are replaced wholesale from the collections, with 0 as the third
  ' ItemAttribute argument. This happens before the empty check, so the move's settings change
  ' even if the save is then refused.
  FutureMove.Settings.AttributesToAdd = AttributesToAdd.Select(Function(attribute) New ItemAttribute(attribute.StationId, attribute.AttributeType, 0, attribute.AttributeNumber)).ToList
  FutureMove.Settings.AttributesToRemove = AttributesToRemove.Select(Function(attribute) New ItemAttribute(attribute.StationId, attribute.AttributeType, 0, attribute.AttributeNumber)).ToList
  If HasItems(FutureMove.Settings.AttributesToAdd) = False AndAlso HasItems(FutureMove.Settings.AttributesToRemove) = False Then
    MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectAtLeastOneCategoryAttributeToAddOrRemoveText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    Exit Sub
  End If

  ' Each saved move is marked Current before it is written.
  FutureMove.Status = FutureMoveStatusEnum.Current

  Try
    Try
      ' The buttons are disabled to prevent a second submit during the write. The outer Finally
      ' re-enables them on every path.
      OkButton.IsEnabled = False
      CancelButton.IsEnabled = False

      Dim result As BooleanResult = Await MyriadDatabase.Media.WriteMediaItemFutureMoveAsync(FutureMove, True)
      ' A Nothing result closes nothing and shows nothing. The dialog stays open.
      If result Is Nothing Then
        Exit Sub
      End If
      ' A non-empty message counts as failure. VB compares a Nothing string as empty, so a result
      ' without a message passes.
      If result?.FailOrExceptionMessage > "" Then
        MessageBox.Show(result.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If

      ' The watcher is told about OK before DialogResult closes the window.
      _WindowWatcher.UserClickedOk()

      Try
        ' WPF throws if DialogResult is set on a window not shown with ShowDialog. That exception
        ' is swallowed here.
        DialogResult = True
      Catch ex As Exception

      End Try
    Catch ex As Exception
      ' Exceptions from the write are shown, and the dialog stays open.
      MessageBox.Show(ex.Message, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Try
  Finally
    OkButton.IsEnabled = True
    CancelButton.IsEnabled = True
  End Try
End Sub

''' <summary>
''' Reports the cancel to the watcher, then closes the dialog with a False result.
''' </summary>
Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
  _WindowWatcher.UserClickedCancel()
  DialogResult = False
End Sub

End Class
End Namespace
