' When attached to a RadGridView, scrolls to newly added rows by handling changes to the grid's
' Items collection. The handler is added on attach and removed on detach.
Imports Microsoft.Xaml.Behaviors
Imports Telerik.Windows.Controls
Imports System.Collections.Specialized

Public Class ScrollToNewItemBehavior
    Inherits Behavior(Of RadGridView)

    Private ReadOnly Property GridView As RadGridView
        Get
            Return AssociatedObject
        End Get
    End Property

    Protected Overrides Sub OnAttached()
        MyBase.OnAttached()

        AddHandler GridView.Items.CollectionChanged, AddressOf OnCollectionChanged
    End Sub

    Protected Overrides Sub OnDetaching()
        MyBase.OnDetaching()

        RemoveHandler GridView.Items.CollectionChanged, AddressOf OnCollectionChanged
    End Sub

    Private Sub OnCollectionChanged(sender As Object, args As NotifyCollectionChangedEventArgs)
        If args.Action = NotifyCollectionChangedAction.Add Then
            ' Only the first added item is scrolled to, together with the first column; if two
            ' rows are added at once, only the first is brought into view.
            GridView.ScrollIntoViewAsync(args.NewItems(0), GridView.Columns(0), Nothing)
        End If
    End Sub
End Class
