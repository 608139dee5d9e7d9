' Carries the list of auto-player items handed to event handlers.
Namespace AutoPlayer
    Public Class AutoPlayerItemEventArgs
        Inherits EventArgs
        Public Property Items As List(Of AutoPlayerItem)
        Public Sub New(items As List(Of AutoPlayerItem))
            Me.Items = items
        End Sub
    End Class
End Namespace
