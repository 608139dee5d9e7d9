' Holds the text of a cue file in a bindable property that raises PropertyChanged when a set
' stores a new value.
Imports System.ComponentModel

Public Class ParseCueFileParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region " PROPERTIES "

    Private _FileContents As String
    Public Property FileContents As String
        Get
            Return _FileContents
        End Get
        Set(value As String)
            ' The Nothing test comes before Equals to avoid calling it on Nothing, so while unset,
            ' every assignment (even Nothing) notifies; setting "a" twice notifies once.
            If _FileContents Is Nothing OrElse Not _FileContents.Equals(value) Then
                _FileContents = value
                NotifyPropertyChanged("FileContents")
            End If
        End Set
    End Property

#End Region

End Class
