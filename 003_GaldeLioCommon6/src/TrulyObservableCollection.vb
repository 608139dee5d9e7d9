' Extends ObservableCollection so that a property change on any item is reported twice: once as
' ItemPropertyChangedEvent and once as a Replace CollectionChanged for that item's index. The
' class handles its own CollectionChanged to attach handlers to added items and detach them from
' removed ones. ClearItems detaches handlers before clearing.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Windows

Public NotInheritable Class TrulyObservableCollection(Of T As INotifyPropertyChanged) : Inherits ObservableCollection(Of T)

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Items go through Add one at a time, so each one raises CollectionChanged and gets its
    ''' handler attached. A Nothing sequence gives an empty collection.
    ''' </summary>
    Public Sub New(pItems As IEnumerable(Of T))
        Me.New()
        If pItems IsNot Nothing Then
            For Each item As T In pItems
                Me.Add(item)
            Next
        End If
    End Sub

    Private Sub FullObservableCollectionCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles Me.CollectionChanged
        If e.NewItems IsNot Nothing Then
            For Each Item As Object In e.NewItems
                Dim ncItem = DirectCast(Item, INotifyPropertyChanged)
                If ncItem IsNot Nothing Then
                    AddHandler ncItem.PropertyChanged, AddressOf ItemPropertyChanged
                End If
            Next
        End If

        ' The Replace raised by ItemPropertyChanged lists the same item as both new and old. One
        ' handler is added above and one removed here, so the item keeps exactly one subscription.
        If e.OldItems IsNot Nothing Then
            For Each Item As Object In e.OldItems
                Dim ncItem = DirectCast(Item, INotifyPropertyChanged)
                If ncItem IsNot Nothing Then
                    RemoveHandler ncItem.PropertyChanged, AddressOf ItemPropertyChanged
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clear raises a Reset change without old items, so handlers are detached here before clearing.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each item As T In Me
            If item IsNot Nothing Then
                RemoveHandler item.PropertyChanged, AddressOf ItemPropertyChanged
            End If
        Next
        MyBase.ClearItems()
    End Sub

    Public Class NotifyCollectionItemPropertyChangedEventArgs : Inherits NotifyCollectionChangedEventArgs
        Public Sub New(action As NotifyCollectionChangedAction, newItem As Object, oldItem As Object, index As Integer)
            MyBase.New(action, newItem, oldItem, index)
        End Sub
    End Class
    ''' <summary>
    ''' Raised when any child property changes
    ''' </summary>
    Public Event ItemPropertyChangedEvent(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
    Private Sub ItemPropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        RaiseEvent ItemPropertyChangedEvent(sender, e)
        Try
            Dim args As New NotifyCollectionItemPropertyChangedEventArgs(NotifyCollectionChangedAction.Replace, sender, sender, Me.IndexOf(DirectCast(sender, T)))

            ' With no WPF Application, the notification is raised on the calling thread. Otherwise
            ' Dispatcher.Invoke runs it on the UI thread and waits for it.
            If Application.Current Is Nothing Then
                Me.OnCollectionChanged(args)
            Else
                Application.Current.Dispatcher.Invoke(Sub()
                                                          Me.OnCollectionChanged(args)
                                                      End Sub)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
