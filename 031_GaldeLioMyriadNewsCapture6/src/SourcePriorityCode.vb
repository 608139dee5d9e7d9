' Holds a Category priority and a code string. Each setter raises PropertyChanged only when it
' receives a value that differs from the stored one. Changes inside the held Category are passed
' on as a notification with a null property name, which tells listeners that every property may
' have changed.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.News.Database


Public Class SourcePriorityCode : Implements INotifyPropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(ByVal priority As Category, code As String)
        ' Both fields start as Nothing, so each assignment made through the setters stores its
        ' value and raises PropertyChanged.
        Me.Priority = priority
        Me.code = code
    End Sub

    ''' <summary>
    ''' WithEvents moves the handler below to each newly assigned Category, so only the current
    ''' priority is observed.
    ''' </summary>
    Private WithEvents _Priority As Category
    Property Priority As Category
        Get
            Return _Priority
        End Get
        Set(ByVal value As Category)
            If _Priority Is Nothing OrElse Not _Priority.Equals(value) Then
                _Priority = value
                NotifyPropertyChanged("Priority")
            End If
        End Set
    End Property

    Private _Code As String
    Property Code As String
        Get
            Return _Code
        End Get
        Set(value As String)
            If (_Code Is Nothing OrElse Not _Code.Equals(value)) Then
                _Code = value
                NotifyPropertyChanged("Code")
            End If
        End Set
    End Property

    Private Sub _Priority_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Priority.PropertyChanged
        NotifyPropertyChanged(Nothing)
    End Sub
End Class
