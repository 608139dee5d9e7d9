' Wraps one station attribute together with an optional item count, and raises PropertyChanged
' when either value changes so that bound views refresh. The constructors assign through the
' property setters, so building an instance with values also raises notifications.
Imports System.ComponentModel

Namespace Stations.Attributes

Public Class AttributeDetails
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Attribute As MyriadMediaEngineCore6.StationAttribute
    Public Property Attribute As MyriadMediaEngineCore6.StationAttribute
        Get
            Return _Attribute
        End Get
        Set(value As MyriadMediaEngineCore6.StationAttribute)
            ' When the stored attribute is Nothing, the new value is always taken and the change
            ' reported, even if it is also Nothing; otherwise Equals decides whether anything
            ' changed.
            If _Attribute Is Nothing OrElse Not _Attribute.Equals(value) Then
                _Attribute = value
                NotifyPropertyChanged("Attribute")
            End If
        End Set
    End Property

    Private _ItemCount As Integer?
    Public Property ItemCount As Integer?
        Get
            Return _ItemCount
        End Get
        Set(value As Integer?)
            ' Nullable Equals treats two empty values as equal, so setting Nothing over Nothing
            ' raises no notification.
            If Not _ItemCount.Equals(value) Then
                _ItemCount = value
                NotifyPropertyChanged("ItemCount")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(attribute As MyriadMediaEngineCore6.StationAttribute)
        Me.Attribute = attribute
    End Sub

    Public Sub New(attribute As MyriadMediaEngineCore6.StationAttribute, itemCount As Integer?)
        Me.Attribute = attribute
        Me.ItemCount = itemCount
    End Sub
End Class

End Namespace
