' Holds a named import-source option with an arbitrary Tag payload, raising PropertyChanged for
' binding when either value changes.
Imports System.ComponentModel

Public Class ImportSourceAttribute
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            ' A null current name is always overwritten and announced; otherwise String.Equals
            ' compares ordinally, so a change of case counts as a change.
            If _Name Is Nothing OrElse Not (_Name.Equals(value)) Then
                _Name = value
                NotifyPropertyChanged("Name")
            End If
        End Set
    End Property

    Private _Tag As Object
    Public Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(value As Object)
            ' Change detection uses the current Tag's own Equals, so strings and value types
            ' compare by value.
            If _Tag Is Nothing OrElse Not (_Tag.Equals(value)) Then
                _Tag = value
                NotifyPropertyChanged("Tag")
            End If
        End Set
    End Property

End Class
