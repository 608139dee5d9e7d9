''' <summary>
''' A Telerik RadListBox that scrolls the last newly added item into view; removals and resets carry
''' no new items.
''' </summary>
Public Class ScrollingRadListBox : Inherits Telerik.Windows.Controls.RadListBox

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
