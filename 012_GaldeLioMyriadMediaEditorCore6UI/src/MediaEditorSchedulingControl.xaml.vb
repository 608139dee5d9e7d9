' Code-behind for a WPF control that edits how a media item is scheduled on the selected station:
' advert scheduling, a day-by-hour restriction grid, and a list of attributes for link-followed-by
' matching. The view model arrives through a dependency property, and its change callback copies
' it into a WithEvents field so that database changes can be forwarded to the advert line control.
' Each handler that changes data calls SetIsEdited(True) on the selected station. The hour grid
' depends on call order: PreviewMouseDown on a cell records that cell's state, and the grid's
' PreviewMouseUp uses it and then clears it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

Partial Public Class MediaEditorSchedulingControl
    Implements INotifyPropertyChanged
    Private _MetricsWatcher As New ObjectWatcher(Me)

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) _
                Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Holds the same object as the dependency property so that the Handles clause below follows
    ''' whichever view model is current; assigning a WithEvents field moves the handler from the old
    ''' object to the new one.
    ''' </summary>
    Private WithEvents _ViewModel As SmoothEdit.SmoothEditViewModel
    ''' <summary>
    ''' The change callback runs however the value is set, including through bindings that never
    ''' call the CLR property setter.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty =
                           DependencyProperty.Register("ViewModel", GetType(SmoothEdit.SmoothEditViewModel),
                                                       GetType(MediaEditorSchedulingControl),
                                                       New PropertyMetaData(AddressOf ViewModelUpdated))
    Public Property ViewModel As SmoothEdit.SmoothEditViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get
        Set(value As SmoothEdit.SmoothEditViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    Private Shared Sub ViewModelUpdated(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim Ctrl = CType(d, MediaEditorSchedulingControl)
        If Ctrl IsNot Nothing Then
            ' TryCast turns a cleared or wrongly typed value into Nothing, which detaches the
            ' PropertyChanged handler.
            Ctrl._ViewModel = TryCast(e.NewValue, SmoothEdit.SmoothEditViewModel)
            ' Pushes the current database to the advert line control at once, because the handler
            ' below only reacts to later changes.
            Ctrl.AdvertLineCtrl.MyriadDatabase = Ctrl?.ViewModel?.MyriadDatabase
        End If
    End Sub

    ''' <summary>
    ''' Keeps the advert line control on the same database when the view model swaps its database.
    ''' </summary>
    Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        If e.PropertyName = NameOf(SmoothEditViewModel.MyriadDatabase) Then
            AdvertLineCtrl.MyriadDatabase = Me?.ViewModel?.MyriadDatabase
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the selected station has scheduling data.
    ''' </summary>
    Private Sub EnableAdvertScheduling_Click(sender As Object, e As RoutedEventArgs)
        If Me?.ViewModel?.SelectedStation?.MediaItemScheduling IsNot Nothing Then
            With ViewModel.SelectedStation
                ' Advert scheduling cannot be enabled for the item until the station's advert
                ' scheduler is on, so the user is warned and nothing changes.
                If Not .StationSettings.Scheduling.ScheduleAdverts Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.BeforeYouCanEnableAdvertsToBeScheduledNeedToEnableAdvertSchedulerForThisStationText,
                                    GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                End If
                ' Seeds one advert line tagged with the station's id only when the list is empty,
                ' so lines that already exist are kept.
                If .AdvertLines.Count = 0 Then
                    .AdvertLines.Add(New AdvertLine() With {.StationId = ViewModel.SelectedStation.StationInfoViewModel.Model.StationId})
                End If
            End With
            ' Lets the view model re-check whether the item type may still be changed now that
            ' advert lines exist.
            ViewModel.SetCanChangeItemType()
            ViewModel?.SelectedStation?.SetIsEdited(True)
        End If
    End Sub

    Private Sub DisableAdvertScheduling_Click(sender As Object, e As RoutedEventArgs)
        If Me?.ViewModel?.SelectedStation?.MediaItemScheduling IsNot Nothing Then
            ViewModel.SelectedStation.AdvertLines.Clear()
            ' When neither per-station attributes nor per-station advert lines are enabled, these
            ' settings are treated as shared, so every station is inhibited and loses its advert
            ' lines, not just the selected one.
            If Not ViewModel.MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes AndAlso Not ViewModel.MyriadDatabase.DatabaseSettings.Media.EnablePerStationAdvertLines Then
                ' Aparently turned off so disable this media on all stations
                For Each Station In ViewModel.MediaItemPerStationDetails
                    Station.MediaItemScheduling.SchedulingInhibited = True
                    Station.AdvertLines?.Clear()
                Next
            End If
            ViewModel.SetCanChangeItemType()
            ViewModel?.SelectedStation?.SetIsEdited(True)
        End If
    End Sub

    ''' <summary>
    ''' Ignores edits raised while the view model is loading, so filling the control does not mark
    ''' the station as edited.
    ''' </summary>
    Private Sub AdvertLineControl_Edited(sender As Object, e As EventArgs)
        If ViewModel IsNot Nothing AndAlso Not ViewModel.IsLoading Then
            ViewModel?.SelectedStation?.SetIsEdited(True)
        End If
    End Sub

    ''' <summary>
    ''' Tri-state: Nothing means no hour cell was pressed, True means the pressed cell held a
    ''' non-zero restriction, and False means it held zero.
    ''' </summary>
    Private _HourRestrictionsCellDownValue As Boolean? = Nothing
    Private Sub HourRestrictionsCell_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        If TypeOf sender Is DataGridCell Then
            Dim Cell = CType(sender, DataGridCell)
            Dim Column = Cell.Column
            If Column IsNot Nothing Then
                ' The column's display position is taken as the hour, so columns must be shown in
                ' hour order, and moving a column changes which hour it edits.
                Dim Hour = Column.DisplayIndex
                If Hour.IsInRange(0, 23) Then
                    Dim DayHourRestriction = TryCast(Cell.DataContext, DayHourRestriction)
                    If DayHourRestriction IsNot Nothing Then
                        _HourRestrictionsCellDownValue = DayHourRestriction.HourRestrictions(Hour) <> 0
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click on a column header first selects that hour for every day row, and then one shared
    ''' target value is applied to all selected cells.
    ''' </summary>
    Private Sub HourRestrictionsGrid_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) _
                                                   Handles HourRestrictionsGrid.PreviewMouseUp
        Dim ColumnHeader = TryCast(e?.OriginalSource, DataGridColumnHeader)
        If ColumnHeader IsNot Nothing Then
            HourRestrictionsGrid.SelectedCells.Clear()
            For Each DayHourRestriction In HourRestrictionsGrid.Items
                HourRestrictionsGrid.SelectedCells.Add(New DataGridCellInfo(DayHourRestriction, ColumnHeader.Column))
            Next
        End If
        Dim NewValue As Integer? = Nothing
        If _HourRestrictionsCellDownValue IsNot Nothing Then
            ' Inverts the pressed cell: pressing a cell holding 3 gives True here, so NewValue is
            ' 0 and every selected non-zero cell is cleared.
            NewValue = If(_HourRestrictionsCellDownValue, 0, 1)
        End If
        ' Reset before the loop so a later mouse-up that had no cell press does not reuse a stale
        ' value.
        _HourRestrictionsCellDownValue = Nothing
        For Each CellInfo In HourRestrictionsGrid.SelectedCells
            Dim Hour = CellInfo.Column.DisplayIndex
            If Hour.IsInRange(0, 23) Then
                Dim DayHourRestriction = TryCast(CellInfo.Item, DayHourRestriction)
                If DayHourRestriction IsNot Nothing Then
                    ' With no pressed cell, as on a header click, the first valid selected cell
                    ' decides: if that day's hour holds 0, every selected day gets 1.
                    If NewValue Is Nothing Then
                        NewValue = If(DayHourRestriction.HourRestrictions(Hour) <> 0, 0, 1)
                    End If
                    ' Writes and marks the station edited only when the value actually changes.
                    If DayHourRestriction.HourRestrictions(Hour) <> NewValue Then
                        DayHourRestriction.HourRestrictions(Hour) = CInt(NewValue)
                        ViewModel?.SelectedStation?.SetIsEdited(True)
                    End If
                End If
            End If
        Next
        ' The selection is cleared so the grid acts as a set of toggles rather than keeping a
        ' visible selection.
        HourRestrictionsGrid.SelectedCells.Clear()
    End Sub

    Private Sub AddLinkFollowedByAttributeButton_Click(sender As Object, e As RoutedEventArgs) _
                                                      Handles AddLinkFollowedByAttributeButton.Click
        Dim StationId = ViewModel.GetSelectedStationId()
        Dim StationAttributesId = ViewModel.MyriadDatabase.GetStationAttributesId(StationId)
        ' Collects the attribute types already chosen, leaving out generic type items, and passes
        ' them to the selection window.
        Dim PriorSelectedAttributeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum) =
            (From a In ViewModel.SelectedStation.LinkFollowedByAttributeSelectedAttributes
             Where a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.MediaItemGenericTypeItem
             Select a.AttributeType).
             ToList
        Dim Win As New SelectStationAttributeWindow(ViewModel.MyriadDatabase, MediaItemTypes.Song, Nothing, StationAttributesId,
                                                    Nothing, PriorSelectedAttributeTypes) With {.Owner = Window.GetWindow(Me)}
        ' ShowDialog returns a nullable Boolean, and a cancelled or closed dialog does not add
        ' anything.
        If Win.ShowDialog() Then
            Dim NewAttribute = Win.SelectedAttribute
            If NewAttribute IsNot Nothing Then
                Dim SelectedAttributes = ViewModel.SelectedStation.LinkFollowedByAttributeSelectedAttributes
                ' Rejects an exact repeat, meaning the same type and the same number.
                If SelectedAttributes.Any(Function(attribute) _
                                              attribute.AttributeType = NewAttribute.AttributeType AndAlso
                                              attribute.AttributeNumber = NewAttribute.AttributeNumber) Then
                    MessageBox.Show(
                      String.Format(My.Resources.DatabaseResources.ValueAlreadyInListOfRequiredAttributesText,
                                    NewAttribute.Description),
                      GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                ElseIf NewAttribute.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.MediaItemGenericTypeItem AndAlso
                                SelectedAttributes.Any(
                                    Function(attribute) attribute.AttributeType = NewAttribute.AttributeType) Then
                    MessageBox.Show(
                      String.Format(My.Resources.PlayoutStringResources.
                                    YouCanAddOneEachAttributeToListRequiredAttributesText, NewAttribute.AttributeType),
                      GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                Else
                    SelectedAttributes.Add(NewAttribute)
                    _ViewModel.SelectedStation?.SetIsEdited(True)
                    ' Refreshes the preview of matching items after the list changes.
                    _ViewModel?.SelectedStation?.UpdateLinkFollowedByItemsResultsDelayedAsync()
                End If
            End If
        End If
    End Sub

    Private Sub RemoveLinkFollowedByAttributeButton_Click(sender As Object, e As RoutedEventArgs)
        Dim Button = TryCast(sender, Button)
        If Button IsNot Nothing Then
            ' Each remove button is bound to its own attribute row, so its DataContext identifies
            ' which entry to remove.
            Dim StationAttribute = TryCast(Button.DataContext, StationAttribute)
            If StationAttribute IsNot Nothing Then
                Try
                    ViewModel.SelectedStation.LinkFollowedByAttributeSelectedAttributes.Remove(StationAttribute)
                    _ViewModel?.SelectedStation?.UpdateLinkFollowedByItemsResultsDelayedAsync()
                    _ViewModel.SelectedStation?.SetIsEdited(True)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

#Disable Warning BC42024 ' Unused local variable: 'Win'.
    Private Async Sub SeeLinkFollowedByItemsButton_Click(sender As Object, e As RoutedEventArgs) _
                                                        Handles SeeLinkFollowedByItemsButton.Click
        ' An empty attribute list and the case where no search parameters can be built both lead
        ' to the same message, and the library is not opened.
        If Not HasItems(ViewModel.SelectedStation.LinkFollowedByAttributeSelectedAttributes) Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouHaveNotYetSelectedAnyAttibutesSoThisLinkCanBeScheduledToPlayBeforeAllSongsText,
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim SearchParams = ViewModel.SelectedStation.PrepareLinkFollowedBySearchParams()
        If SearchParams Is Nothing Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouHaveNotYetSelectedAnyAttibutesSoThisLinkCanBeScheduledToPlayBeforeAllSongsText,
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        ' Opens the media library filtered by the link-followed-by search parameters; the returned
        ' window is not used afterwards.
        Dim Win = Await PlayoutCoreUIShared.ShowMediaLibraryAsync(Me, ViewModel.MyriadDatabase, ViewModel?.CurrentUser,
                                                                   Nothing, Nothing, Nothing, Nothing, SearchParams)
    End Sub
#Enable Warning BC42024 ' Unused local variable: 'Win'.

End Class
