' Groups the templates found at one location type and path. Only replacing the Templates
' collection raises PropertyChanged here; changes to its items surface through the collection's
' own events.
Imports System.ComponentModel

Public Class TemplateLocationInfo
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property LocationType As NewsTemplateLocationTypeEnum
    Public Property Path As String
    Public Property Templates As ObjectModel.ObservableCollection(Of SourceTemplateInfo)
        Get
            Return _Templates
        End Get
        Set(ByVal value As ObjectModel.ObservableCollection(Of SourceTemplateInfo))
            ' ObservableCollection compares by reference, so reassigning the same instance is
            ' silent. The field starts as an empty collection.
            If _Templates Is Nothing OrElse _Templates.Equals(value) = False Then
                _Templates = value
                NotifyPropertyChanged("Templates")
            End If
        End Set
    End Property
    Private _Templates As New ObjectModel.ObservableCollection(Of SourceTemplateInfo)

End Class
