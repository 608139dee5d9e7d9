' Holds one media item awaiting replication: the remote and local view models, the local id and
' the chosen action, with change notification for data binding. Each settable property raises
' PropertyChanged only when its stored value changes, passing its own name. MediaItem is derived
' from RemoteItem, and LocalItemStatus is a plain field, so neither raises notifications.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia

Namespace Replication
Public Class ReplicateMediaItemInfo
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The string must match a property name exactly, or bound views will not refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _RemoteItem As MediaItemViewModel
    Public Property RemoteItem() As MediaItemViewModel
        Get
            Return _RemoteItem
        End Get
        Set(value As MediaItemViewModel)
            ' This uses the view model's own Equals; while the field is Nothing, every assignment
            ' is stored and raises the event, even an assignment of Nothing.
            If (_RemoteItem Is Nothing) OrElse (Not _RemoteItem.Equals(value)) Then
                _RemoteItem = value
                NotifyPropertyChanged("RemoteItem")
            End If
        End Set
    End Property

    Private _LocalItem As MediaItemViewModel
    Public Property LocalItem() As MediaItemViewModel
        Get
            Return _LocalItem
        End Get
        Set(value As MediaItemViewModel)
            If (_LocalItem Is Nothing) OrElse (Not _LocalItem.Equals(value)) Then
                _LocalItem = value
                NotifyPropertyChanged("LocalItem")
            End If
        End Set
    End Property

    Private _LocalMediaId As Integer
    Public Property LocalMediaId() As Integer
        Get
            Return _LocalMediaId
        End Get
        Set(value As Integer)
            ' Values are compared, so writing the current id again raises nothing; the id starts
            ' at 0.
            If _LocalMediaId.Equals(value) = False Then
                _LocalMediaId = value
                NotifyPropertyChanged("LocalMediaId")
            End If
        End Set
    End Property

    Private _Action As ReplicateMediaActionEnum
    Public Property Action() As ReplicateMediaActionEnum
        Get
            Return _Action
        End Get
        Set(value As ReplicateMediaActionEnum)
            If _Action.Equals(value) = False Then
                _Action = value
                NotifyPropertyChanged("Action")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The item being replicated: the remote one.
    ''' </summary>
    Public ReadOnly Property MediaItem As MyriadMediaEngineCore6.MediaItem
        Get
            ' This is Nothing while RemoteItem is unset, and setting RemoteItem raises no change
            ' for this property.
            Return _RemoteItem?.MediaItem
        End Get
    End Property

    ''' <summary>
    ''' Where an AddAsNewLink action takes its link from; nothing in this version sets one.
    ''' </summary>
    Public Property NewLinkSourceInfo As Object

    Public LocalItemStatus As ReadItemStatusResult

End Class
End Namespace
