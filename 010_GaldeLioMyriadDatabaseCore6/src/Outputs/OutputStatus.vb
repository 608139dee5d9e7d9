' Carries a code, a description and a body as observable properties, raising PropertyChanged only
' when a setter receives a different value. The three-argument constructor assigns through the
' setters, so their change checks run during construction, but no listener can be attached yet.
Imports System.ComponentModel

Namespace Outputs
    Public Class OutputStatus
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged for the named property.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As [String])
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(code As Integer, description As String, body As String)
            Me.Code = code
            Me.Description = description
            Me.Body = body
        End Sub

        Private _Code As Integer
        Public Property Code As Integer
            Get
                Return _Code
            End Get
            Set(value As Integer)
                ' Code starts at 0, so New(0, ...) leaves it unchanged and raises nothing for it.
                If _Code.Equals(value) = False Then
                    _Code = value
                    NotifyPropertyChanged("Code")
                End If
            End Set
        End Property

        Private _description As String
        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                ' The Nothing check keeps Equals off a Nothing field. While _description is
                ' Nothing, every assignment notifies; after that, the ordinal, case-sensitive
                ' comparison decides.
                If _description Is Nothing OrElse _description.Equals(value) = False Then
                    _description = value
                    NotifyPropertyChanged("Description")
                End If
            End Set
        End Property

        Private _body As String
        Public Property Body As String
            Get
                Return _body
            End Get
            Set(value As String)
                ' Follows the same rule as Description, including notifying on every assignment
                ' while _body is Nothing.
                If _body Is Nothing OrElse _body.Equals(value) = False Then
                    _body = value
                    NotifyPropertyChanged("Body")
                End If
            End Set
        End Property

    End Class
End Namespace
