' Holds a numbered, titled range of split groups. It raises PropertyChanged for listeners such as
' data binding, and each setter raises it only when the stored value changes.
Imports System.ComponentModel

Namespace Splits

    Public Class SplitGroupRange
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _RangeNumber As Integer
        Public Property RangeNumber As Integer
            Get
                Return Me._RangeNumber
            End Get
            Set(ByVal value As Integer)
                ' For example, setting RangeNumber to 3 twice raises the event only on the first
                ' call.
                If Not Me._RangeNumber.Equals(value) Then
                    Me._RangeNumber = value
                    NotifyPropertyChanged("RangeNumber")
                End If
            End Set
        End Property

        Private _RangeTitle As String
        Public Property RangeTitle As String
            Get
                Return Me._RangeTitle
            End Get
            Set(ByVal value As String)
                ' The Nothing test keeps Equals from being called on a null field. As a result,
                ' while the title is still Nothing, any assignment, even Nothing, stores the value
                ' and raises the event.
                If Me._RangeTitle Is Nothing OrElse Not Me._RangeTitle.Equals(value) Then
                    Me._RangeTitle = value
                    NotifyPropertyChanged("RangeTitle")
                End If
            End Set
        End Property


    End Class

End Namespace
