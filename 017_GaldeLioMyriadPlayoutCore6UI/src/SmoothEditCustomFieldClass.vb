' Bindable holder that pairs a media custom field type with a string value for editing. Each
' setter stores the value and raises PropertyChanged only when the new value differs, so bound
' views refresh without extra notifications. The typed constructor goes through the FieldType
' setter, so creating an object can raise a notification too.
Imports GaldeLio.MyriadMediaEngineCore6

Public Class SmoothEditCustomFieldClass
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _FieldType As MediaCustomFieldType
    Public Property FieldType As MediaCustomFieldType
        Get
            Return _FieldType
        End Get
        Set(value As MediaCustomFieldType)
            If CObj(_FieldType) Is Nothing OrElse Not _FieldType.Equals(value) Then
                _FieldType = value
                NotifyPropertyChanged("FieldType")
            End If
        End Set
    End Property

    Private _Value As String
    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(value As String)
            ' A current value of Nothing always counts as a change, so assigning Nothing again
            ' still raises PropertyChanged.
            If _Value Is Nothing OrElse Not _Value.Equals(value) Then
                _Value = value
                NotifyPropertyChanged("Value")
            End If
        End Set
    End Property


    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Sub New()
    End Sub

    Sub New(newFieldType As MediaCustomFieldType)
        Me.FieldType = newFieldType
    End Sub

End Class
