' Wraps a MediaImporter for display, mirroring its import items as MediaImportItemViewModel
' objects in an observable collection and passing its property-change notices through under the
' same names. The importer's ItemsAdded, ItemsCleared, ItemsRemoved and ItemsSet events each bring
' ImportItems back in line and then raise ItemsChanged. Listeners of ItemsChanged can therefore
' read ImportItems as current. The read-only properties read straight through to the importer and
' fall back to fixed defaults when none is set.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.ModGeneral
Imports GaldeLio.Common6.ModGeneral

Public Class MediaImporterViewModel
    Implements INotifyPropertyChanged

#Region "--PROPERTY CHANGED LOGIC--"

    ''' <summary>
    ''' Occurs when a property is changed.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the <see cref="PropertyChanged"/> event for the specified property.
    ''' </summary>
    ''' <param name="propName">Specifies the name of the property that has changed.</param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "--CONSTRUCTOR--"
    Public Sub New(importer As MediaImportWizard.MediaImporter)
        ' The importer must be assigned before the initial fill, because the fill reads _Importer
        ' and the WithEvents field routes later importer events to the handlers below.
        Me.Importer = importer
        ' Items loaded into the importer before construction were never seen by the handlers, so
        ' the ItemsSet handler is run directly to build the initial list.
        If HasItems(importer.ImportItems) Then
            _Importer_ItemsSet(importer, EventArgs.Empty)
        End If
    End Sub

#End Region

    Public Event ItemsChanged(sender As Object, e As EventArgs)

    Private WithEvents _Importer As MediaImportWizard.MediaImporter
    Public Property Importer As MediaImportWizard.MediaImporter
        Get
            Return _Importer
        End Get
        Set(value As MediaImportWizard.MediaImporter)
            If _Importer Is Nothing OrElse Not _Importer.Equals(value) Then
                _Importer = value
                NotifyPropertyChanged(NameOf(Importer))
            End If
        End Set
    End Property

    Private _ImportItems As New ObservableCollection(Of MediaImportWizard.MediaImportItemViewModel)
    Public Property ImportItems As ObservableCollection(Of MediaImportWizard.MediaImportItemViewModel)
        Get
            Return _ImportItems
        End Get
        Set(value As ObservableCollection(Of MediaImportWizard.MediaImportItemViewModel))
            If _ImportItems Is Nothing OrElse Not _ImportItems.Equals(value) Then
                _ImportItems = value
                NotifyPropertyChanged(NameOf(ImportItems))
            End If
        End Set
    End Property

    ' The importer's values that the wizards watch by name; their changes come through
    ' _Importer_PropertyChanged under the same names.
    Public ReadOnly Property GoodItemCount As Integer
        Get
            ' Falls back to 0 when no importer is set. The properties below likewise fall back to
            ' Unknown, FromFile, Nothing and Idle.
            Return If(_Importer?.GoodItemCount, 0)
        End Get
    End Property

    Public ReadOnly Property BadItemCount As Integer
        Get
            Return If(_Importer?.BadItemCount, 0)
        End Get
    End Property

    Public ReadOnly Property MediaAllocationType As MediaImportWizard.MediaIdAllocationEnum
        Get
            Return If(_Importer?.MediaAllocationType, MediaImportWizard.MediaIdAllocationEnum.Unknown)
        End Get
    End Property

    Public ReadOnly Property ItemTitling As MediaImportWizard.MediaImportItem.ItemTitlingEnum
        Get
            Return If(_Importer?.ItemTitling, MediaImportWizard.MediaImportItem.ItemTitlingEnum.FromFile)
        End Get
    End Property

    Public ReadOnly Property Separator1 As String
        Get
            Return _Importer?.Separator1
        End Get
    End Property

    Public ReadOnly Property Separator2 As String
        Get
            Return _Importer?.Separator2
        End Get
    End Property

    Public ReadOnly Property Status As MediaImportWizard.ImporterStatusEnum
        Get
            Return If(_Importer?.Status, MediaImportWizard.ImporterStatusEnum.Idle)
        End Get
    End Property

    Private Sub _Importer_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Importer.PropertyChanged
        ' Every name is passed on unfiltered, including ones this class has no property for, and
        ' the sender becomes this view model rather than the importer.
        NotifyPropertyChanged(e.PropertyName)
    End Sub

    Private Sub _Importer_ItemsAdded(sender As Object, e As MediaImportWizard.MediaImporter.MediaImportItemEventArgs) Handles _Importer.ItemsAdded
        ' Appends one new wrapper per added item in the event's order, leaving existing wrappers
        ' in place.
        For Each importItem In e.Items
            ImportItems.Add(New MediaImportWizard.MediaImportItemViewModel(importItem))
        Next
        RaiseEvent ItemsChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub _Importer_ItemsCleared(sender As Object, e As EventArgs) Handles _Importer.ItemsCleared
        ImportItems?.Clear()
        RaiseEvent ItemsChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub _Importer_ItemsRemoved(sender As Object, e As MediaImportWizard.MediaImporter.MediaImportItemEventArgs) Handles _Importer.ItemsRemoved
        ' Rather than finding the removed wrappers, the whole list is rebuilt from the importer's
        ' remaining items. The old collection is emptied and a new instance is assigned, which
        ' raises PropertyChanged for ImportItems so bindings move to the new one.
        ImportItems?.Clear()
        ImportItems = New ObservableCollection(Of MediaImportWizard.MediaImportItemViewModel)(Importer.ImportItems.Select(Function(it As MediaImportWizard.MediaImportItem)
                                                                                                                              Return New MediaImportWizard.MediaImportItemViewModel(it)
                                                                                                                          End Function))
        RaiseEvent ItemsChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub _Importer_ItemsSet(sender As Object, e As EventArgs) Handles _Importer.ItemsSet
        ' Unlike removal, this refills the existing collection instance, so the ImportItems
        ' property itself raises no PropertyChanged.
        ImportItems?.Clear()
        ImportItems.AddRange(_Importer.ImportItems.Select(Function(it As MediaImportWizard.MediaImportItem)
                                                              Return New MediaImportWizard.MediaImportItemViewModel(it)
                                                          End Function))
        RaiseEvent ItemsChanged(Me, EventArgs.Empty)
    End Sub

End Class
