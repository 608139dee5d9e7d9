''' <summary>
''' Holds an original string and its replacement, reporting changes to either through
''' INotifyPropertyChanged. Each setter skips the store and the event when the new value equals the
''' current non-null one, and the two-argument constructor assigns through those setters rather than
''' the fields.
''' </summary>
Public Class AiVoiceReplacementWordPair
    Implements ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    'Database Fields
    '_______________
    Private _Original As String
    Public Property Original As String
        Get
            Return _Original
        End Get
        Set(value As String)
            ' The Nothing test runs first so Equals is never called on a null field; while the
            ' field is still Nothing, every set, even of Nothing, stores the value and raises the
            ' event.
            If _Original Is Nothing OrElse Not _Original.Equals(value) Then
                _Original = value
                NotifyPropertyChanged("Original")
            End If
        End Set
    End Property

    Private _Replacement As String
    Public Property Replacement As String
        Get
            Return _Replacement
        End Get
        Set(value As String)
            If _Replacement Is Nothing OrElse Not _Replacement.Equals(value) Then
                _Replacement = value
                NotifyPropertyChanged("Replacement")
            End If
        End Set
    End Property

    Public Sub New()
        'allow parameterless constructor
    End Sub
    Public Sub New(original As String, replacement As String)
        Me.Original = original
        Me.Replacement = replacement
    End Sub
End Class
