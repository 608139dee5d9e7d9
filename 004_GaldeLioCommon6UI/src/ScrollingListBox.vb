' A WPF ListBox that scrolls the last newly added item into view before the base class handles the
' change.
Imports System.Windows.Controls

Public Class ScrollingListBox : Inherits ListBox

    Protected Overrides Sub OnItemsChanged(e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            Dim i = e.NewItems.Count
            If i > 0 Then
                ScrollIntoView(e.NewItems(i - 1))
            End If
        End If
        MyBase.OnItemsChanged(e)
    End Sub

End Class
