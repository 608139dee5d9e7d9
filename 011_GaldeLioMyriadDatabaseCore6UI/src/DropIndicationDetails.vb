Imports System.ComponentModel

''' <summary>
''' What a row-reorder drag carries in its "DropDetails" payload: the row being dragged, the row
''' under the mouse and where the drop would land relative to it.
''' </summary>
Public Class DropIndicationDetails
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _CurrentDraggedItem As Object
    Public Property CurrentDraggedItem As Object
        Get
            Return _CurrentDraggedItem
        End Get
        Set(value As Object)
            If Not Object.Equals(_CurrentDraggedItem, value) Then
                _CurrentDraggedItem = value
                NotifyPropertyChanged(NameOf(CurrentDraggedItem))
            End If
        End Set
    End Property

    Private _CurrentDraggedOverItem As Object
    Public Property CurrentDraggedOverItem As Object
        Get
            Return _CurrentDraggedOverItem
        End Get
        Set(value As Object)
            If Not Object.Equals(_CurrentDraggedOverItem, value) Then
                _CurrentDraggedOverItem = value
                NotifyPropertyChanged(NameOf(CurrentDraggedOverItem))
            End If
        End Set
    End Property

    Private _CurrentDropPosition As Telerik.Windows.Controls.DropPosition = Telerik.Windows.Controls.DropPosition.None
    Public Property CurrentDropPosition As Telerik.Windows.Controls.DropPosition
        Get
            Return _CurrentDropPosition
        End Get
        Set(value As Telerik.Windows.Controls.DropPosition)
            If _CurrentDropPosition <> value Then
                _CurrentDropPosition = value
                NotifyPropertyChanged(NameOf(CurrentDropPosition))
            End If
        End Set
    End Property

End Class
