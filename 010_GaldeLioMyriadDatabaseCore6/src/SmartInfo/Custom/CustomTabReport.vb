' Holds a report's entries together with the time it was last updated. PropertyChanged is raised
' when either property is set to a value different from the current one. Items starts as an empty
' list, and adding entries to it raises no notification; only assigning a new list does.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace SmartInfo.Custom
Public Class CustomTabReport
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Private _LastUpdatedUtc As Date
    <DataMember>
    Public Property LastUpdatedUtc As Date
        Get
            Return _LastUpdatedUtc
        End Get
        Set(value As Date)
            If Not _LastUpdatedUtc.Equals(value) Then
                _LastUpdatedUtc = value
                NotifyPropertyChanged("LastUpdatedUtc")
            End If
        End Set
    End Property

    Private _Items As New List(Of CustomItem)
    Public Property Items As List(Of CustomItem)
        Get
            Return _Items
        End Get
        Set(value As List(Of CustomItem))
            ' The comparison is by reference, so assigning the same list instance again raises
            ' nothing. A null current list always takes the new value.
            If _Items Is Nothing OrElse Not _Items.Equals(value) Then
                _Items = value
                NotifyPropertyChanged("Items")
            End If
        End Set
    End Property


End Class
End Namespace
