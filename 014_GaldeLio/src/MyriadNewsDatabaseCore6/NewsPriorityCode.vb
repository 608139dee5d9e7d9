' Holds a priority number together with the text used to match it. Each setter raises
' PropertyChanged only when the value actually changes, so WPF bindings refresh without extra
' notifications.
Option Explicit On

Imports System.Data.SqlClient

Namespace MyriadNewsDatabaseCore6
<Serializable, DebuggerDisplay("Priority: {PriorityReference}, '{PriorityCode}'")>
Public Class NewsPriorityCode
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name. When nothing is subscribed, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _PriorityReference As Integer
    Public Property PriorityReference As Integer
        Get
            Return _PriorityReference
        End Get
        Set(value As Integer)
            ' Setting the same number again raises no event.
            If Not _PriorityReference.Equals(value) Then
                _PriorityReference = value
                NotifyPropertyChanged("PriorityReference")
            End If

        End Set
    End Property


    Private _TextToMatch As String
    Public Property TextToMatch As String
        Get
            Return _TextToMatch
        End Get
        Set(value As String)
            ' While the field is Nothing, every assignment raises the event, including assigning
            ' Nothing again. After that, String.Equals compares ordinally and is case-sensitive,
            ' so changing "Urgent" to "urgent" still raises.
            If _TextToMatch Is Nothing OrElse Not _TextToMatch.Equals(value) Then
                _TextToMatch = value
                NotifyPropertyChanged("TextToMatch")
            End If
        End Set
    End Property

End Class
End Namespace
