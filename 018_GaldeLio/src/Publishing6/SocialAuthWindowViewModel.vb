' Holds the bindable state for a social sign-in window: a SocialAuth model, an info label text and
' a PIN string. Each setter stores a new value and raises PropertyChanged with the property's name
' so bound controls refresh.
Imports System.ComponentModel

Namespace Publishing6
Public Class SocialAuth

End Class

Public Class SocialAuthWindowViewModel
    Implements INotifyPropertyChanged

#Region "Data Bound Items"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Model As SocialAuth
    Public Property Model As SocialAuth
        Get
            Return Me._Model
        End Get
        Set(ByVal value As SocialAuth)
            ' A change is detected with Equals. While the field is still Nothing, every assignment
            ' stores and notifies, even an assignment of Nothing.
            If Me._Model Is Nothing OrElse Me._Model.Equals(value) = False Then
                Me._Model = value
                NotifyPropertyChanged("Model")
            End If
        End Set
    End Property

#End Region

    Public Sub New(theModel As SocialAuth)
        ' Assigning through the property rather than the field runs the setter, so construction
        ' already raises PropertyChanged for Model.
        Me.Model = theModel
    End Sub

    Public Property InfoLabelText As String
        Get
            Return Me._InfoLabelText
        End Get
        Set(ByVal value As String)
            If Me._InfoLabelText Is Nothing OrElse Me._InfoLabelText.Equals(value) = False Then
                Me._InfoLabelText = value
                NotifyPropertyChanged("InfoLabelText")
            End If
        End Set
    End Property

    Public Property PinNumber As String
        Get
            Return Me._PinNumber
        End Get
        Set(ByVal value As String)
            If Me._PinNumber Is Nothing OrElse Me._PinNumber.Equals(value) = False Then
                Me._PinNumber = value
                NotifyPropertyChanged("PinNumber")
            End If
        End Set
    End Property

    Private _InfoLabelText As String
    Private _PinNumber As String

End Class

End Namespace
