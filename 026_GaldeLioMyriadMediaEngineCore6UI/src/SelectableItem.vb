' Wraps a value of type T with a selection flag and a level, raising PropertyChanged and calling
' an optional callback whenever either one actually changes. The callback is supplied through the
' constructor or the public field, and it receives the item and its current IsSelected value.
Imports System.ComponentModel
Imports Newtonsoft.Json

Public Class SelectableItem(Of T)
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property Item As T

    Public Sub New()
    End Sub

    Public Sub New(ByVal item As T)
        Me.Item = item
    End Sub

    Public Sub New(ByVal item As T, ByVal isSelectedChanged As OnSelectedChangedDelegate)
        Me.Item = item
        OnSelectedChangedHandler = isSelectedChanged
    End Sub

    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            ' Setting the same value does nothing. The callback runs before PropertyChanged, so it
            ' sees the new value before bindings refresh.
            If Not _IsSelected.Equals(value) Then
                _IsSelected = value
                OnSelectedChangedHandler?.Invoke(Me, IsSelected)
                NotifyPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    Private _SelectedLevel As Integer
    Public Property SelectedLevel As Integer
        Get
            Return _SelectedLevel
        End Get
        Set(value As Integer)
            ' A level change also fires the callback and an IsSelected notification, passing
            ' IsSelected unchanged.
            If Not _SelectedLevel.Equals(value) Then
                _SelectedLevel = value
                OnSelectedChangedHandler?.Invoke(Me, IsSelected)
                NotifyPropertyChanged("IsSelected")
                NotifyPropertyChanged("SelectedLevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' JsonIgnore keeps the delegate out of Newtonsoft.Json serialization.
    ''' </summary>
    <JsonIgnore>
    Public OnSelectedChangedHandler As OnSelectedChangedDelegate

    Public Delegate Sub OnSelectedChangedDelegate(ByVal sender As SelectableItem(Of T), ByVal newValue As Boolean)

End Class
