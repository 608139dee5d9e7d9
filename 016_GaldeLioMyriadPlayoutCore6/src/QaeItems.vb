Imports System.Collections.ObjectModel

''' <summary>
''' The engine's list of active items in play order: index 0 is the current item, index 1 the
''' next. It relays the state change events of the items it holds.
''' </summary>
Public Class QaeItems

    Public Event QaeItemStateChangeEvent As QaeBaseItem.StateChangeEventEventHandler

    Friend ReadOnly _List As New List(Of QaeBaseItem)
    Private ReadOnly _Lock As New Object

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' isLocal is False for the items a remote playout reports, which this computer shows and
    ''' does not play.
    ''' </summary>
    Public Sub New(isLocal As Boolean)
        Me.IsLocal = isLocal
    End Sub

    Public ReadOnly Property IsLocal As Boolean

    ''' <summary>
    ''' The same items, for the views to bind to.
    ''' </summary>
    Public ReadOnly Property QaeItems As New ObservableCollection(Of QaeBaseItem)

    Public ReadOnly Property Items As List(Of QaeBaseItem)
        Get
            Return _List
        End Get
    End Property

    Public ReadOnly Property ItemsCount As Integer
        Get
            Return _List.Count
        End Get
    End Property

    ''' <summary>
    ''' The current item, or Nothing when the list is empty.
    ''' </summary>
    Public ReadOnly Property MainItem As QaeBaseItem
        Get
            SyncLock _Lock
                Return _List.FirstOrDefault()
            End SyncLock
        End Get
    End Property

    Public Function GetAllItems() As List(Of QaeBaseItem)
        SyncLock _Lock
            Return _List.ToList()
        End SyncLock
    End Function

    ''' <summary>
    ''' The items that may still come to air: those not completed.
    ''' </summary>
    Public Function GetItemsInTheory() As List(Of QaeBaseItem)
        SyncLock _Lock
            Return _List.Where(Function(i) Not i.IsCompleted).ToList()
        End SyncLock
    End Function

    Public Function GetItem(index As Integer) As QaeBaseItem
        SyncLock _Lock
            Return _List(index)
        End SyncLock
    End Function

    Public Function Contains(item As QaeBaseItem) As Boolean
        SyncLock _Lock
            Return _List.Contains(item)
        End SyncLock
    End Function

    Public Overridable Sub AddItem(item As QaeBaseItem)
        SyncLock _Lock
            _List.Add(item)
            QaeItems.Add(item)
        End SyncLock
        AddHandler item.StateChangeEvent, AddressOf ItemStateChangeHandler
    End Sub

    Public Overridable Sub RemoveItem(item As QaeBaseItem)
        SyncLock _Lock
            _List.Remove(item)
            QaeItems.Remove(item)
        End SyncLock
        RemoveHandler item.StateChangeEvent, AddressOf ItemStateChangeHandler
    End Sub

    Public Sub ReplaceItemAt(index As Integer, newItem As QaeBaseItem)
        Dim oldItem As QaeBaseItem
        SyncLock _Lock
            oldItem = _List(index)
            _List(index) = newItem
            QaeItems(QaeItems.IndexOf(oldItem)) = newItem
        End SyncLock
        RemoveHandler oldItem.StateChangeEvent, AddressOf ItemStateChangeHandler
        AddHandler newItem.StateChangeEvent, AddressOf ItemStateChangeHandler
    End Sub

    Public Sub MoveItem(oldIndex As Integer, newIndex As Integer)
        SyncLock _Lock
            Dim item As QaeBaseItem = _List(oldIndex)
            _List.RemoveAt(oldIndex)
            _List.Insert(newIndex, item)
            QaeItems.Move(oldIndex, newIndex)
        End SyncLock
    End Sub

    Private Sub ItemStateChangeHandler(sender As QaeBaseItem, e As QaeBaseItem.StateChangeEventArgs)
        RaiseEvent QaeItemStateChangeEvent(sender, e)
    End Sub

End Class

''' <summary>
''' Items taken off air that are still fading or finishing.
''' </summary>
Public Class CompletingQaeItems
    Inherits QaeItems
End Class
