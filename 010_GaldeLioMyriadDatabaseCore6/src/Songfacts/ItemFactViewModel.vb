' Wraps one string for data binding; setting FactHtml stores it and raises PropertyChanged with
' the property's name, skipping the event when an equal string is assigned.
Imports System.ComponentModel

Namespace Songfacts
Public Class ItemFactViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _FactHtml As String
    Public Property FactHtml As String
        Get
            Return _FactHtml
        End Get
        Set(value As String)
            ' While the field is still Nothing, every assignment notifies, even an assignment of
            ' Nothing.
            If _FactHtml Is Nothing OrElse Not _FactHtml.Equals(value) Then
                _FactHtml = value
                NotifyPropertyChanged("FactHtml")
            End If
        End Set
    End Property
End Class
End Namespace
