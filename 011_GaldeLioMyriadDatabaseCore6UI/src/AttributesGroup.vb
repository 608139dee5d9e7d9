' Holds one attribute type together with an observable collection of the station attributes
' selected for it, for data binding. Replacing the collection raises PropertyChanged, while
' changing AttributeType does not.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Public Class AttributesGroup
    Implements INotifyPropertyChanged


#Region "Notification"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given property name. It is Protected Friend so derived types
    ''' and code in the same assembly can also signal changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region "Public Properties"

    Private _AttributeType As AttributeTypeInfo

    ''' <summary>
    ''' The setter raises no notification, so bound views do not see a replaced value.
    ''' </summary>
    Public Property AttributeType() As AttributeTypeInfo

        Get
            Return _AttributeType
        End Get
        Set(ByVal value As AttributeTypeInfo)
            _AttributeType = value
        End Set
    End Property

    Private _SelectedAttributes As ObservableCollection(Of StationAttribute)

    Public Property SelectedAttributes() As ObservableCollection(Of StationAttribute)
        Get
            ' Created lazily, so the getter never returns Nothing, even after Nothing was
            ' assigned.
            If _SelectedAttributes Is Nothing Then
                _SelectedAttributes = New ObservableCollection(Of StationAttribute)
            End If

            Return _SelectedAttributes
        End Get
        Set(ByVal value As ObservableCollection(Of StationAttribute))
            ' ObservableCollection does not override Equals, so this compares references. Only a
            ' different instance notifies; item changes surface through the collection's own
            ' CollectionChanged.
            If _SelectedAttributes Is Nothing OrElse Not _SelectedAttributes.Equals(value) Then
                _SelectedAttributes = value
                NotifyPropertyChanged("SelectedAttributes")
            End If
        End Set
    End Property

#End Region

End Class
