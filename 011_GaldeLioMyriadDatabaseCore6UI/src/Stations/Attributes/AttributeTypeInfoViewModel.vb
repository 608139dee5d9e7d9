' Builds the view-model tree for attribute management. One ItemTypeAllAttributes per media item
' type holds a list of AttributeTypeInfoViewModel entries plus the one currently selected. Each
' entry holds its AttributeTypeInfo and a collection of AttributeDetails. Derived flags such as
' HasAliases or CanAddOrRemove are computed from the attribute type on every read, so the Info
' setter announces them whenever Info is replaced. Any change to an entry's attribute collection
' is reported as a change of LastAttribute.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Stations.Attributes

Public Class ItemTypeAllAttributes
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ItemType As MediaItemTypes

    Friend Sub New(itemType As MediaItemTypes)
        ' ItemType is a read-only auto-property, so the constructor writes its backing field
        ' directly.
        Me._ItemType = itemType
    End Sub

    Public ReadOnly Property Items As New ObservableCollection(Of AttributeTypeInfoViewModel)

    Private _SelectedAttributeViewModel As AttributeTypeInfoViewModel
    Public Property SelectedAttributeViewModel As AttributeTypeInfoViewModel
        Get
            Return _SelectedAttributeViewModel
        End Get
        Set(value As AttributeTypeInfoViewModel)
            ' A Nothing current value always leads to assignment and notification, including when
            ' Nothing is assigned again. The page listens for this property name to react to
            ' selection.
            If _SelectedAttributeViewModel Is Nothing OrElse Not _SelectedAttributeViewModel.Equals(value) Then
                _SelectedAttributeViewModel = value
                NotifyPropertyChanged("SelectedAttributeViewModel")
            End If
        End Set
    End Property

End Class

Public Class AttributeTypeInfoViewModel

    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ItemType As MediaItemTypes

    Private _Info As AttributeTypeInfo
    Public Property Info As AttributeTypeInfo
        Get
            Return _Info
        End Get
        Set(value As AttributeTypeInfo)
            If _Info Is Nothing OrElse Not _Info.Equals(value) Then
                _Info = value
                NotifyPropertyChanged("Info")

                ' The flags below derive from Info, so bindings to them only refresh if their
                ' names are raised here as well.
                NotifyPropertyChanged("HasAliases")
                NotifyPropertyChanged("CanAddOrRemove")
                NotifyPropertyChanged("HasBackcolor")
                NotifyPropertyChanged("HasItemCount")
            End If
        End Set
    End Property

    Public ReadOnly Property HasItemCount As Boolean
        Get
            If Info Is Nothing Then Return False
            ' Only SubjectAttribute entries carry an item count; any other type, or a missing
            ' Info, gives False.
            Return Info.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubjectAttribute
        End Get
    End Property

    Public ReadOnly Property HasAliases As Boolean
        Get
            If Info Is Nothing Then Return False
            Return Info.AttributeType = AttributeTypeInfo.AttributesTypeEnum.SubjectAttribute
        End Get
    End Property

    Public ReadOnly Property CanAddOrRemove As Boolean
        Get
            If Info Is Nothing Then Return False
            ' The five listed types return False; every other type, SubjectAttribute included,
            ' returns True.
            Select Case Info.AttributeType
                Case AttributeTypeInfo.AttributesTypeEnum.SegmentStation,
                    AttributeTypeInfo.AttributesTypeEnum.CarrierAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.ProducerAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.GenreAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.InstrumentalVocalSound

                    Return False
            End Select
            Return True
        End Get
    End Property

    Public ReadOnly Property HasBackcolor As Boolean
        Get
            If Info Is Nothing Then Return False
            Select Case Info.AttributeType
                Case AttributeTypeInfo.AttributesTypeEnum.SegmentStation,
                    AttributeTypeInfo.AttributesTypeEnum.CarrierAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.ProducerAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.GenreAttribute,
                    AttributeTypeInfo.AttributesTypeEnum.InstrumentalVocalSound

                    Return True
            End Select
            Return True
        End Get
    End Property

    Friend Sub New(itemType As MediaItemTypes, info As AttributeTypeInfo)
        Me._ItemType = itemType
        ' Assigning through the property rather than the field raises the Info notification and
        ' its dependent flags during construction.
        Me.Info = info
    End Sub

    Private WithEvents _Attributes As New ObservableCollection(Of AttributeDetails)
    Public ReadOnly Property Attributes As ObservableCollection(Of AttributeDetails)
        Get
            Return _Attributes
        End Get
    End Property

    Public ReadOnly Property LastAttribute As AttributeDetails
        Get
            ' Computed on each read from the collection, so it is Nothing while the collection is
            ' empty.
            Return _Attributes.LastOrDefault
        End Get
    End Property

    ''' <summary>
    ''' WithEvents on the collection field routes every add, remove, replace or reset here, which
    ''' keeps bindings to LastAttribute current.
    ''' </summary>
    Private Sub _Attributes_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _Attributes.CollectionChanged
        NotifyPropertyChanged("LastAttribute")
    End Sub
End Class


End Namespace
