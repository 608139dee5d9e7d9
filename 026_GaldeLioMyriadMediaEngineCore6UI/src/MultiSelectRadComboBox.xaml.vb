' Wraps a Telerik RadComboBox (RadCB) so that its multi-selection can be bound both ways through
' the SelectedItems dependency property. Assigning a new list rebuilds RadCB's selection in the
' property callback. User changes in RadCB flow back as adds and removes on that same bound list.
' The _IsSettingSelectedItems flag, set only during the callback, keeps the two paths from feeding
' each other.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Telerik.Windows.Controls

Partial Public Class MultiSelectRadComboBox
    Implements INotifyPropertyChanged

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Dependency Properties"
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(IList), GetType(MultiSelectRadComboBox), New PropertyMetadata(Nothing))
    Public Property ItemsSource As IList
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(value As IList)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register("SelectedItems", GetType(IList), GetType(MultiSelectRadComboBox), New PropertyMetadata(Nothing, AddressOf SelectedItemsPropertyCallback))
    Public Property SelectedItems As IList
        Get
            Return GetValue(SelectedItemsProperty)
        End Get
        Set(value As IList)
            SetValue(SelectedItemsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs when SelectedItems is assigned and replaces RadCB's selection with the new list's
    ''' items. The selection is left empty when the new value is Nothing or is not an IList.
    ''' </summary>
    Private Shared Sub SelectedItemsPropertyCallback(target As DependencyObject, args As DependencyPropertyChangedEventArgs)
        Dim NewList As IList = TryCast(args.NewValue, IList)

        With CType(target, MultiSelectRadComboBox)
            ' While this flag is set, RadCB_SelectionChanged ignores the Clear and Add calls below
            ' instead of writing them back into the list being copied.
            ._IsSettingSelectedItems = True
            .RadCB.SelectedItems.Clear()

            If Not NewList Is Nothing Then
                For Each Item In NewList
                    .RadCB.SelectedItems.Add(Item)
                Next
            End If

            ._IsSettingSelectedItems = False
        End With
    End Sub
#End Region

#Region "Fields"
    Private _IsSettingSelectedItems As Boolean
#End Region

#Region "Event Sinks"
    Private Sub RadCB_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles RadCB.SelectionChanged
        If Not TypeOf sender Is RadComboBox Then Exit Sub
        If _IsSettingSelectedItems Then Exit Sub
        ' With no bound list there is nowhere to record the change, so user selections remain only
        ' in RadCB.
        If SelectedItems Is Nothing Then Exit Sub

        For Each AddedItem In e.AddedItems
            ' The Contains check stops an item from appearing twice in the bound list.
            If Not SelectedItems.Contains(AddedItem) Then
                SelectedItems.Add(AddedItem)
            End If
        Next

        For Each RemovedItem In e.RemovedItems
            SelectedItems.Remove(RemovedItem)
        Next
    End Sub
#End Region
End Class
