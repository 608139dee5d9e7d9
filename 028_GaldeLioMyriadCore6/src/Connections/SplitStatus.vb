' Tracks a split count as a bindable value. Setting NumberSplits raises PropertyChanged only when
' the new number differs from the stored one, so listeners are not notified for repeated identical
' assignments.
Imports System.Runtime.CompilerServices
Imports GaldeLio.Localisation

Namespace Connections


    Public Class SplitStatus
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Friend access lets code in the same assembly raise notifications for any property name,
        ''' and RaiseEvent does nothing when no handlers are attached.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Private _NumberSplits As Integer
        Public Property NumberSplits As Integer
            Get
                Return _NumberSplits
            End Get
            Set(value As Integer)
                ' Assigning 3 when the count is already 3 stays silent, while 3 to 4 notifies.
                If Not _NumberSplits.Equals(value) Then
                    _NumberSplits = value
                    NotifyPropertyChanged("NumberSplits")
                End If
            End Set
        End Property

    End Class


End Namespace
