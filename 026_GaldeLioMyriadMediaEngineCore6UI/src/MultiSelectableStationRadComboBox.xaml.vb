' Binds a Telerik RadComboBox (RadCB) to a list of SelectableStationAttribute items whose
' IsSelected flags record which ones are chosen. Assigning SelectedItems pushes only the flagged
' items into RadCB. User changes in RadCB set or clear those flags and add or remove items in the
' bound list. Both paths end in UpdateSelectedAttributes, whose setter derives
' SelectedItemBackColor from the first attribute and SelectedAttributesSummary from all of them.
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Telerik.Windows.Controls

Partial Public Class MultiSelectableStationRadComboBox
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
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(IList), GetType(MultiSelectableStationRadComboBox), New PropertyMetadata(Nothing))
    Public Property ItemsSource As IList
        Get
            Return GetValue(ItemsSourceProperty)
        End Get
        Set(value As IList)
            SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register("SelectedItems", GetType(IList), GetType(MultiSelectableStationRadComboBox), New PropertyMetadata(Nothing, AddressOf SelectedItemsPropertyCallback))
    Public Property SelectedItems As IList
        Get
            Return GetValue(SelectedItemsProperty)
        End Get
        Set(value As IList)
            SetValue(SelectedItemsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Every item in the new list must be a SelectableStationAttribute, because the loop casts each
    ''' one. Unflagged items stay in the list but are not shown as selected.
    ''' </summary>
    Private Shared Sub SelectedItemsPropertyCallback(target As DependencyObject, args As DependencyPropertyChangedEventArgs)
        Dim NewList As IList = TryCast(args.NewValue, IList)

        With CType(target, MultiSelectableStationRadComboBox)
            ' Stops RadCB_SelectionChanged from flipping IsSelected flags and editing the bound
            ' list while the selection is rebuilt.
            ._IsSettingSelectedItems = True
            .RadCB.SelectedItems.Clear()

            If Not NewList Is Nothing Then
                For Each Item As SelectableStationAttribute In NewList
                    If Item.IsSelected Then
                        .RadCB.SelectedItems.Add(Item)
                    End If
                Next
            End If

            ._IsSettingSelectedItems = False
            ' Called after the flag is cleared, so the derived properties match the new list even
            ' though the handler was suppressed.
            .UpdateSelectedAttributes()
        End With
    End Sub
#End Region

#Region "Event Sinks"
    Private Sub RadCB_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles RadCB.SelectionChanged
        If Not TypeOf sender Is RadComboBox Then Exit Sub
        If _IsSettingSelectedItems Then Exit Sub
        If SelectedItems Is Nothing Then Exit Sub

        For Each AddedItem As SelectableStationAttribute In e.AddedItems
            ' UpdateSelectedAttributes and the property callback read this flag, not list
            ' membership.
            AddedItem.IsSelected = True

            If Not SelectedItems.Contains(AddedItem) Then
                SelectedItems.Add(AddedItem)
            End If
        Next

        For Each RemovedItem As SelectableStationAttribute In e.RemovedItems
            RemovedItem.IsSelected = False
            SelectedItems.Remove(RemovedItem)
        Next

        UpdateSelectedAttributes()
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Keeps only the SelectableStationAttribute items in the bound list that have IsSelected set;
    ''' for example, three items with two flagged yield a two-item list. Each non-Nothing result is
    ''' a new List, so the setter's Equals check, which is a reference comparison for List, lets the
    ''' update through.
    ''' </summary>
    Private Sub UpdateSelectedAttributes()
        If SelectedItems Is Nothing Then
            SelectedAttributes = Nothing
        Else
            SelectedAttributes =
                SelectedItems.Cast _
                    (Of Object).Where _
                    (Function(a) TypeOf (a) Is SelectableStationAttribute AndAlso CType(a, SelectableStationAttribute).IsSelected).Select _
                    (Function(a) DirectCast(a, SelectableStationAttribute)).ToList
        End If
    End Sub
#End Region

#Region "Fields"
    Private _IsSettingSelectedItems As Boolean
#End Region

#Region "Write-once Properties"
    Private _SelectedAttributes As List(Of SelectableStationAttribute)
    Public Property SelectedAttributes As List(Of SelectableStationAttribute)
        Get
            Return _SelectedAttributes
        End Get
        Set(value As List(Of SelectableStationAttribute))
            ' Also passes when the stored list is Nothing, so assigning Nothing over Nothing still
            ' resets the color and summary and raises the notification.
            If _SelectedAttributes Is Nothing OrElse Not _SelectedAttributes.Equals(value) Then
                _SelectedAttributes = value

                ' The color comes from the first selected attribute only, while the summary joins
                ' every attribute's Description; for example, descriptions A and B give "A, B".
                With _SelectedAttributes?.FirstOrDefault
                    If Not ?.Attribute Is Nothing Then
                        SelectedItemBackColor = If(.Attribute?.BackColor.HasValue, .Attribute.BackColor.Value, Nothing)
                        SelectedAttributesSummary = String.Join(", ", _SelectedAttributes.Select(Function(a) a.Attribute.Description).ToArray)
                    Else
                        ' A Nothing list, an empty list, or a first item without an Attribute all
                        ' reset the color to its default and empty the summary.
                        SelectedItemBackColor = Nothing
                        SelectedAttributesSummary = ""
                    End If
                End With

                NotifyPropertyChanged("SelectedAttributes")
            End If
        End Set
    End Property

    Private _SelectedAttributesSummary As String
    Public Property SelectedAttributesSummary As String
        Get
            Return _SelectedAttributesSummary
        End Get
        Set(value As String)
            If _SelectedAttributesSummary Is Nothing OrElse Not _SelectedAttributesSummary.Equals(value) Then
                _SelectedAttributesSummary = value

                NotifyPropertyChanged("SelectedAttributesSummary")
            End If
        End Set
    End Property

    Public Shared ReadOnly SelectedItemBackColorProperty As DependencyProperty = DependencyProperty.Register("SelectedItemBackColor", GetType(Color), GetType(MultiSelectableStationRadComboBox), New PropertyMetadata(Nothing))
    Public Property SelectedItemBackColor As Color
        Get
            ' An unset value comes back as Nothing and is returned as the default Color.
            Return If(GetValue(SelectedItemBackColorProperty) Is Nothing, Nothing, DirectCast(GetValue(SelectedItemBackColorProperty), Color))
        End Get
        Set(value As Color)
            SetValue(SelectedItemBackColorProperty, value)
        End Set
    End Property
#End Region

End Class
