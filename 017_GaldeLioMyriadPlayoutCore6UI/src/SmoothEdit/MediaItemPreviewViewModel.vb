Imports System.ComponentModel

Namespace SmoothEdit

    ''' <summary>
    ''' The title and subtitle of the item that the <see cref="SmoothEditViewModel"/> edits, as a
    ''' preview shows them
    ''' </summary>
    Public Class MediaItemPreviewViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _Owner As SmoothEditViewModel

        Public Sub New(owner As SmoothEditViewModel)
            Me._Owner = owner
        End Sub

        Public ReadOnly Property ItemTitle As String
            Get
                Return Me._Owner?.MediaItem?.ItemTitle
            End Get
        End Property

        Public ReadOnly Property ItemSubTitle As String
            Get
                Return Me._Owner?.MediaItem?.ItemSubTitle
            End Get
        End Property

    End Class

End Namespace
