' Code-behind for the attributes page. InitPage fills the type combo box; choosing a type loads
' its station attributes from the database into a fresh ItemTypeAllAttributes bound to the grids.
' Row selection in the detail grid is copied into the view model, and the split button opens a
' value editor for that entry and saves its attributes when the dialog is confirmed.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.BaseClasses
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.Stations.Search
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI

Namespace Stations.Attributes

Partial Public Class AttributesPage
    Public Shared ReadOnly Property AttributesPageName = "Attributes Manager"
#Region " Constructors "

    Public Sub New()
    End Sub

#End Region

    Public Sub InitPage()

        For Each itemType In {MediaItemTypes.Symphony, MediaItemTypes.Composition, MediaItemTypes.Movement, MediaItemTypes.Recording, MediaItemTypes.Segment}
            ' Each combo box item shows the type's display value and keeps the enum value itself
            ' in DataContext, which the selection handler reads back.
            cmbtypes.Items.Add(New ComboBoxItem() With {
                                 .Content = itemType.GetKeyValue().Value,
                                 .DataContext = itemType
                                 })
        Next

        ' Index 1 selects Composition, the second entry above; setting it raises SelectionChanged,
        ' which performs the first load.
        cmbtypes.SelectedIndex = 1
    End Sub

#Region " Properties "
    Private WithEvents wwTypeVM As ItemTypeAllAttributes
#End Region

#Region " Methods "


    Private Sub wwTypeVM_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles wwTypeVM.PropertyChanged
        Select Case e.PropertyName
            Case "SelectedAttributeViewModel"
                updateDetail()

        End Select
    End Sub

#End Region

    Private Sub cmbtypes_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cmbtypes.SelectionChanged
        Dim selectedCB As ComboBoxItem = cmbtypes.SelectedItem
        If selectedCB IsNot Nothing Then
            loadAttributesTypesForItemType(selectedCB.DataContext)
        End If

    End Sub

    Private Sub loadAttributesTypesForItemType(itemType As MyriadCore6.MediaItemTypes)
        Dim attributesByTypes = StationAttribute.GetStationAttributes(MyriadManager.DatabaseConnection, itemType)
        ' Replacing the WithEvents field detaches the handler from the previous view model and
        ' attaches it to the new one, so selection events from an old type are no longer handled.
        wwTypeVM = New ItemTypeAllAttributes(itemType)
        For Each item In attributesByTypes
            wwTypeVM.Items.Add(New AttributeTypeInfoViewModel(itemType, item))
        Next

        detailGrid.ItemsSource = wwTypeVM.Items
        mainGrid.DataContext = wwTypeVM
        ' A new view model has no selection yet, so the detail grid context starts as Nothing
        ' until a row is chosen.
        detailGrid.DataContext = wwTypeVM.SelectedAttributeViewModel
    End Sub

    Private Sub updateDetail()

        Dim isSelectvvVM = detailGrid.SelectedItem Is wwTypeVM.SelectedAttributeViewModel
    End Sub

    Private Sub detailGrid_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles detailGrid.SelectionChanged
        ' Ignored until a type has been loaded; a row that is not an AttributeTypeInfoViewModel
        ' sets the selection to Nothing.
        If wwTypeVM IsNot Nothing Then
            Dim vvVM = TryCast(detailGrid.SelectedItem, AttributeTypeInfoViewModel)
            wwTypeVM.SelectedAttributeViewModel = vvVM
        End If
    End Sub

    Private Sub SplitButton_Click(sender As Object, e As RoutedEventArgs)
        editAttributeValue(TryCast(detailGrid.SelectedItem, AttributeTypeInfoViewModel))
    End Sub

    Private Sub editAttributeValue(selectedVM As AttributeTypeInfoViewModel)
        Dim dialog As New StationAttributeValueEditor(selectedVM)
        ' ShowDialog returns a nullable Boolean; only True saves, while False or Nothing leaves
        ' the database untouched. Each attribute is written with the current user's member id and
        ' its own ID.
        If dialog.ShowDialog Then
            'Save all attribute values
            For Each attDetail In selectedVM.Attributes
                selectedVM.Info.Save(MyriadManager.DatabaseConnection, MyriadManager.Current_User.Member_Id, attDetail.Attribute, attDetail.Attribute.ID)
            Next

        End If
    End Sub


End Class

End Namespace
